Imports System.ServiceModel
Imports Rendalor

''' <summary>
''' The program's start as frmMain_Load runs it behind the licence check: database adapter (SQL
''' Server stand-in), station manager, WCF service and the main window.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub StartBehindTheLicenceCheck_OpensAdapterStationManagerServiceAndWindow()
        RunningProgram.Run(
            Sub(program)
                Assert.NotNull(program.Form.GetAdapter())
                Assert.Same(StationManager.GetInstance, program.Field("stationMgr"))
                Assert.Equal(CommunicationState.Opened, CType(program.Field("host"), ServiceHost).State)
                ' Shown: the bus scans and the asset checks, reported in the default tab's activity log.
                program.Invoke("CheckStation")
                Assert.Contains("Searching for GPIB devices", CType(RunningProgram.FieldOf(program.Field("DeviceStatus1"), "rtbActivityLog"), RichTextBox).Text)

                ' The window: the DUT tab area with its default tab, the toolbars and the status strip.
                Assert.Equal("TabPage1", CType(program.Field("tabDevices"), TabControl).TabPages(0).Name)
                Assert.Equal("Station: STATION-1", CType(program.Field("StatusLabelStation"), ToolStripItem).Text)
                Assert.Equal(4, CType(program.Field("cmbInterface"), ToolStripComboBox).Items.Count)
            End Sub)
    End Sub

End Class
