Imports System.ServiceModel
Imports Rendalor

''' <summary>
''' The program's start as frmMain_Load runs it behind the licence check: database adapter (SQL
''' Server stand-in), station manager, WCF service and the main window.
''' </summary>
Public Class StartTests

    Private Const Any As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.Static

    ''' <summary>A licence as the licensing library would grant it to a production install.</summary>
    Private Class ProductionLicense
        Inherits License
        Public Sub New()
            registered = True
            installMode = InstallModeEnum.Production
        End Sub
    End Class

    Private Shared Function Invoke(target As Object, name As String) As Object
        Return target.GetType().GetMethod(name, Any).Invoke(target, Nothing)
    End Function

    ' A field of the form, or a control (WithEvents fields compile to properties).
    Private Shared Function Field(target As Object, name As String) As Object
        Dim f As FieldInfo = target.GetType().GetField(name, Any)
        If f IsNot Nothing Then Return f.GetValue(target)
        Return target.GetType().GetProperty(name, Any).GetValue(target)
    End Function

    ' Runs the start on its own STA thread named MAIN, as Load names the UI thread.
    Private Shared Sub OnMainThread(start As Action)
        Dim failure As Exception = Nothing
        Dim ui As New Threading.Thread(Sub()
                                           Try
                                               start()
                                           Catch ex As Exception
                                               failure = ex
                                           End Try
                                       End Sub)
        ui.Name = "MAIN"
        ui.SetApartmentState(Threading.ApartmentState.STA)
        ui.Start()
        ui.Join()
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    <Fact>
    Public Sub StartBehindTheLicenceCheck_OpensAdapterStationManagerServiceAndWindow()
        OnMainThread(AddressOf Start)
    End Sub

    Private Sub Start()
        Using sql As New SqlStandIn()
            Dim settings = Global.Rendalor.My.MySettings.Default
            settings("UseNetwork") = True
            settings("IsSQLAdapter") = True
            settings("SQLServerName") = sql.Source
            settings("DatabaseName") = SqlStandIn.Database
            settings("PIPE_NAME") = "net.tcp://127.0.0.1:" & SqlStandIn.FreePort() & "/RendalorTests"
            settings("DirAllAssets") = Path.Combine(Path.GetTempPath(), "RendalorAssets-" & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar
            settings("DirTestLibrary") = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c, "\"c) & Path.DirectorySeparatorChar

            Dim frm As New frmMain()
            Try
                ' Load's steps after the licence check, in its order.
                testExecutive = frm
                myLicense = New ProductionLicense()
                ' The station's data folder, which the installer makes.
                Directory.CreateDirectory(GetATEDataFolder())
                appMode = CType([Enum].Parse(GetType(Services.ApplicationModeEnum), "Simulation"), Services.ApplicationModeEnum)
                stnType = GetStationTypeFromAppMode(appMode)
                Invoke(frm, "InitializeAdapter")
                Assert.NotNull(frm.GetAdapter())
                Dim stationMgr As StationManager = StationManager.GetInstance
                Assert.Same(stationMgr, StationManager.GetInstance)
                frm.GetType().GetField("stationMgr", Any).SetValue(frm, stationMgr)
                workerLookup = New Dictionary(Of String, ExecutiveWorker)
                Assert.True(CBool(Invoke(frm, "StartWCF")))
                Assert.Equal(CommunicationState.Opened, CType(Field(frm, "host"), ServiceHost).State)
                stationName = "STATION-1"
                Invoke(frm, "SetupUserInterface")
                ' Shown: the bus scans and the asset checks, reported in the default tab's activity log.
                Invoke(frm, "CheckStation")
                Assert.Contains("Searching for GPIB devices", CType(Field(Field(frm, "DeviceStatus1"), "rtbActivityLog"), RichTextBox).Text)

                ' The window: the DUT tab area with its default tab, the toolbars and the status strip.
                Assert.Equal("TabPage1", CType(Field(frm, "tabDevices"), TabControl).TabPages(0).Name)
                Assert.Equal("Station: STATION-1", CType(Field(frm, "StatusLabelStation"), ToolStripItem).Text)
                Assert.Equal(4, CType(Field(frm, "cmbInterface"), ToolStripComboBox).Items.Count)
            Finally
                Dim host = CType(Field(frm, "host"), ServiceHost)
                If host IsNot Nothing Then host.Abort()
                frm.Dispose()
            End Try
        End Using
    End Sub

End Class
