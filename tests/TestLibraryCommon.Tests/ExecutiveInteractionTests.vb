Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports Rendalor.DatabaseLibrary

''' <summary>
''' A test class built by the executive's InvokeTest talks to the executive's ExecutiveInteraction
''' service, which the executive's StartWCF hosts on a net.tcp address in PIPE_NAME.
''' </summary>
Public Class ExecutiveInteractionTests

    Private Const DUT_KEY As String = "MS46122B_1234"
    Private Const TEST_ID As Long = 11
    Private Const SETUP_ID As Long = 7
    Private Const NonPublic As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.Static

    ''' <summary>The DUT a device tab holds; the service reads it late-bound.</summary>
    Public Class Dut
        Public Property Address As String = "192.168.0.9"
        Public Property InterfaceType As Integer = 3
        Public Property Manufacturer As String = "Rendalor"
        Public Property ModelNumber As String = "MS46122B"
        Public Property SerialNumber As String = "1234"
        Public Property Version As String = "1.0"
    End Class

    Private Shared Sub SetMember(target As Object, type As Type, name As String, value As Object)
        Dim field As FieldInfo = type.GetField(name, NonPublic)
        If field IsNot Nothing Then
            field.SetValue(target, value)
        Else
            type.GetProperty(name, NonPublic).SetValue(target, value)
        End If
    End Sub

    Private Shared Function GetMember(target As Object, name As String) As Object
        Dim type As Type = target.GetType()
        Dim field As FieldInfo = type.GetField(name, NonPublic)
        If field IsNot Nothing Then Return field.GetValue(target)
        Return type.GetProperty(name, NonPublic).GetValue(target)
    End Function

    <Fact>
    Public Sub TestClassReachesTheExecutiveServiceAndIsDisposed()
        Dim exe As Assembly = GetType(Rendalor.Services.ExecutiveInteraction).Assembly
        Dim globals As Type = exe.GetType("Rendalor.modGlobal", True)
        Dim settings = exe.GetType("Rendalor.My.MySettings", True).GetProperty("Default", NonPublic).GetValue(Nothing)
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)   ' a free port on this machine
        probe.Start()
        settings("PIPE_NAME") = "net.tcp://127.0.0.1:" & CType(probe.LocalEndpoint, Net.IPEndPoint).Port & "/RendalorTests"
        probe.Stop()
        settings("DirTestLibrary") = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c, "\"c) & Path.DirectorySeparatorChar

        ' The test's setup as the DB holds it (TestSetupJoin), on the Access stand-in.
        Dim dbFile As String = Path.GetTempFileName()
        Using conn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & dbFile)
            conn.Open()
            For Each sql As String In {"CREATE TABLE TestSetupJoin (TestID LONG, SetupID LONG, SetupSequence LONG)",
                                       "INSERT INTO TestSetupJoin (TestID, SetupID, SetupSequence) VALUES (" & TEST_ID & ", " & SETUP_ID & ", 1)"}
                Using cmd As New OleDbCommand(sql, conn)
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using

        ' The executive's window with one DUT tab, its worker and the assets allocated to it,
        ' as AddDUT and BeginTesting leave them.
        Dim frm As New Rendalor.frmMain()
        Dim page As TabPage = CType(GetMember(frm, "tabDevices"), TabControl).TabPages(0)
        page.Name = DUT_KEY
        page.Controls(0).Name = DUT_KEY
        Dim devStatus As Rendalor.DeviceStatus = page.Controls(0)
        SetMember(Nothing, globals, "testExecutive", frm)
        SetMember(Nothing, globals, "stationName", "STATION-7")
        SetMember(Nothing, globals, "myLicense", New Rendalor.OpenLicense(""))
        Dim workerType As Type = exe.GetType("Rendalor.modGlobal+ExecutiveWorker", True)
        ' PopulateObjectMembers fills the boxed structure itself (a VB Object assignment would copy it).
        Dim worker As Object = Runtime.Serialization.FormatterServices.PopulateObjectMembers(Activator.CreateInstance(workerType),
            {workerType.GetField("DUT"), workerType.GetField("DUTName")}, {New Dut, "MS46122B (S/N: 1234)"})
        Dim workers As IDictionary = Activator.CreateInstance(GetType(Dictionary(Of ,)).MakeGenericType(GetType(String), workerType))
        workers.Add(DUT_KEY, worker)
        SetMember(Nothing, globals, "workerLookup", workers)
        Dim asset As New List(Of Object) From {"N5173B", Rendalor.Instrument.InstrumentObject.HWInterfaceType.GPIB, "GPIB0::19::INSTR", "A1001", False, "Keysight"}
        SetMember(frm, GetType(Rendalor.frmMain), "assetsInUse", New Dictionary(Of String, Dictionary(Of Long, List(Of List(Of Object)))) From {
            {DUT_KEY, New Dictionary(Of Long, List(Of List(Of Object))) From {{SETUP_ID, New List(Of List(Of Object)) From {asset}}}}})
        Dim adapter As New Adapter(Transaction.TransactionType.Access, dbFile)
        SetMember(frm, GetType(Rendalor.frmMain), "dbAdapter", adapter)

        ' This thread plays the executive's UI thread, where StartWCF runs (frmMain's Load).
        Dim host As ServiceModel.ServiceHost = Nothing
        Try
            Assert.True(CBool(GetType(Rendalor.frmMain).GetMethod("StartWCF", NonPublic).Invoke(frm, Nothing)))
            host = GetMember(frm, "host")
            Assert.IsType(GetType(ServiceModel.NetTcpBinding), host.Description.Endpoints(0).Binding)

            ' The executive runs the test on the DUT's thread while this (UI) thread serves the calls.
            Dim result As Object = Nothing
            Dim failure As Exception = Nothing
            Dim run As New Thread(Sub()
                                      Try
                                          result = GetType(Rendalor.frmMain).GetMethod("InvokeTest", NonPublic).Invoke(frm, New Object() {
                                              Path.GetFileName(GetType(SampleTest).Assembly.Location), GetType(SampleTest).FullName, "Measure", New Long() {TEST_ID}})
                                      Catch ex As Exception
                                          failure = ex
                                      End Try
                                  End Sub)
            run.Name = DUT_KEY
            run.IsBackground = True
            run.Start()
            Dim deadline As Date = Now.AddSeconds(60)
            While run.IsAlive AndAlso Now < deadline
                Application.DoEvents()
                Thread.Sleep(5)
            End While

            Assert.False(run.IsAlive, "the test run did not end")
            Assert.Null(failure)
            Assert.Equal(-1, CInt(result))          ' PASS, and Dispose raised nothing
            Assert.True(SampleTest.Disposed)        ' the executive's Dispose reached Dispose(True)

            ' activity
            Dim log As String = CType(GetMember(devStatus, "rtbActivityLog"), RichTextBox).Text
            Assert.Contains("Measuring S21", log)
            Assert.DoesNotContain("Pipe name:", log)  ' the constructor reported no error
            ' progress
            Assert.Equal(40, SampleTest.Progress)
            Assert.Equal(40, CType(GetMember(devStatus, "ProgressBar"), ProgressBar).Value)
            ' chart, with the axis labels
            Dim chart As DataVisualization.Charting.Chart = GetMember(devStatus, "chartResult")
            Assert.Equal(2, chart.Series("S21").Points.Count)
            Assert.Equal("Frequency (Hz)", chart.ChartAreas(0).AxisX.Title)
            Assert.Equal("S21 (dB)", chart.ChartAreas(0).AxisY.Title)
            ' setting
            Assert.Equal("STATION-7", SampleTest.Station)
            ' assets of the test's setup, in the order the test libraries read them
            Dim received As List(Of Object) = Assert.Single(SampleTest.Assets)
            Assert.Equal(New Object() {"N5173B", CInt(Rendalor.Instrument.InstrumentObject.HWInterfaceType.GPIB), "GPIB0::19::INSTR", "A1001", False, "Keysight"}, received.Take(6).ToArray())
            ' device session storage
            Assert.Same(SampleTest.Assets, SampleTest.StoredBack)
            Assert.False(SampleTest.StillAllocated)
        Finally
            If host IsNot Nothing Then host.Abort()
            frm.Dispose()
            File.Delete(dbFile)
        End Try
    End Sub

End Class
