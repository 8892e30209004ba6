Imports System.Net
Imports System.Net.Sockets
Imports System.Xml
Imports Rendalor

''' <summary>
''' The station jobs: start on an Access database, configure the station (Options), the bus scan
''' through the VISA stand-in, the status strip (test-library drop-down, mode switch), About, the
''' app updater, plug-in menu items, and the adapter's errors in the activity pane.
''' </summary>
Public Class StationJobsTests

    ''' <summary>
    ''' The program's config file as the installer writes it (the exe.config's sections) with this
    ''' run's settings, in place of the test domain's config, which ChangeAppSetting edits and
    ''' My.Settings.Reload reads; the original comes back on Dispose.
    ''' </summary>
    Private NotInheritable Class ProgramConfig
        Implements IDisposable
        Public ReadOnly File As String = AppDomain.CurrentDomain.SetupInformation.ConfigurationFile
        Private ReadOnly original As String = IO.File.ReadAllText(File)

        Public Sub New()
            Dim doc As New XmlDocument
            doc.Load(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Rendalor.exe.config"))
            For Each setting As XmlElement In doc.SelectNodes("//applicationSettings//setting")
                setting.SelectSingleNode("value").InnerText = CStr(Global.Rendalor.My.MySettings.Default(setting.GetAttribute("name")))
            Next
            doc.Save(File)
        End Sub

        Public Function Value(name As String) As String
            Dim doc As New XmlDocument
            doc.Load(File)
            Return doc.SelectSingleNode("//applicationSettings//setting[@name='" & name & "']/value").InnerText
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            IO.File.WriteAllText(File, original)
            Global.Rendalor.My.MySettings.Default.Reload()
        End Sub
    End Class

    ''' <summary>
    ''' Answers the modal windows a job opens on the UI thread: each message box is noted (title)
    ''' and closed; <paramref name="onDialog"/> is called once for each other dialog shown.
    ''' </summary>
    Private NotInheritable Class Dialogs
        Implements IDisposable
        Public ReadOnly Titles As New List(Of String)
        Private ReadOnly seen As New HashSet(Of Form)
        Private ReadOnly timer As New System.Windows.Forms.Timer With {.Interval = 100}

        Public Sub New(Optional onDialog As Action(Of Form) = Nothing)
            AddHandler timer.Tick, Sub()
                                       For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                           If Not f.Visible OrElse TypeOf f Is frmMain Then Continue For
                                           If f.GetType().Name.Contains("MessageBox") Then
                                               Titles.Add(f.Text)
                                               f.Close()
                                           ElseIf seen.Add(f) AndAlso onDialog IsNot Nothing Then
                                               f.BeginInvoke(Sub() onDialog(f))
                                           End If
                                       Next
                                   End Sub
            timer.Start()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            timer.Dispose()
        End Sub
    End Class

    Private Shared Function ActivityLog(program As RunningProgram) As String
        Return CType(RunningProgram.FieldOf(program.Field("DeviceStatus1"), "rtbActivityLog"), RichTextBox).Text
    End Function

    ''' <summary>An Access file (the OleDb stand-in) with the models table the start reads.</summary>
    Private Shared Function AccessDatabase() As String
        Dim file As String = Path.Combine(Path.GetTempPath(), "hjA-" & Guid.NewGuid().ToString("N") & ".mdb")
        IO.File.WriteAllBytes(file, {})
        Assert.True(New Builder().AddTableForAccessDBIfDoesNotExist(file, "Models", "ModelID counter, ModelDescription text(50), Service yesno"))
        Return file
    End Function

    <Fact>
    Public Sub Start_WithAnAccessDatabase_OpensTheAdapterOnTheFile()
        RunningProgram.Run(
            Sub(program)
                Dim settings = Global.Rendalor.My.MySettings.Default
                settings("UseNetwork") = False
                settings("IsSQLAdapter") = False
                settings("DatabaseName") = AccessDatabase()

                program.Invoke("InitializeAdapter")

                Assert.Equal(Transaction.TransactionType.MSAccess, program.Form.GetAdapter().TransactionType)
                Assert.True(program.Form.GetAdapter().GetProductModels(New DataTable))
                Assert.Equal("Server: MS-Access", CType(program.Field("StatusLabelServer"), ToolStripItem).Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub ConfigureStation_TestConnectionToAMissingServer_SaysUnavailable()
        RunningProgram.Run(
            Sub(program)
                Using dialogs As New Dialogs(Sub(f)
                                                 Dim configure = CType(f, frmConfigAppSettings)
                                                 configure.txtServer.Text = "127.0.0.1," & SqlStandIn.FreePort()
                                                 configure.btnTestConn.PerformClick()
                                                 configure.btnCancel.PerformClick()
                                             End Sub)
                    program.Invoke("OptionsToolStripMenuItem_Click", Nothing, EventArgs.Empty)
                    Assert.Equal({"Database Unavailable"}, dialogs.Titles)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub AdapterError_ShowsInTheActivityPane()
        RunningProgram.Run(
            Sub(program)
                Assert.False(program.Form.GetAdapter().SetCalibrationField(1, "NoSuchColumn", "1"))
                Dim log As String = ActivityLog(program)
                Assert.Contains("NoSuchColumn", log)
            End Sub)
    End Sub

    <Fact>
    Public Sub ScanGPIBBus_ReportsTheInstrumentsOnTheVisaBus()
        Dim responder As New TcpListener(IPAddress.Loopback, 0)
        responder.Start()
        Dim answering As Threading.Tasks.Task = Threading.Tasks.Task.Run(
            Sub()
                Try
                    While True
                        Using client = responder.AcceptTcpClient(), stream = client.GetStream(), reader As New StreamReader(stream), writer As New StreamWriter(stream)
                            writer.AutoFlush = True
                            Dim line As String = reader.ReadLine()
                            While line IsNot Nothing
                                If line.Trim().ToUpper() = "*IDN?" Then writer.Write("Rendalor,MS4647B,1234567,1.0" & vbLf)
                                line = reader.ReadLine()
                            End While
                        End Using
                    End While
                Catch ex As Exception
                End Try
            End Sub)
        Environment.SetEnvironmentVariable("VISANS_RESOURCES", "GPIB0::7::INSTR=127.0.0.1:" & CType(responder.LocalEndpoint, IPEndPoint).Port)
        Try
            RunningProgram.Run(
                Sub(program)
                    appMode = Services.ApplicationModeEnum.Normal
                    program.Invoke("ScanGPIBBusToolStripMenuItem_Click", Nothing, EventArgs.Empty)
                    Dim log As String = ActivityLog(program)
                    Assert.Contains("Found 1 GPIB device(s)", log)
                    Assert.Contains("Rendalor MS4647B (S/N: 1234567) at GPIB Address 7", log)
                End Sub)
        Finally
            Environment.SetEnvironmentVariable("VISANS_RESOURCES", Nothing)
            responder.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub ModeSwitch_ToNormal_IsSavedAndShown()
        RunningProgram.Run(
            Sub(program)
                Using config As New ProgramConfig()
                    Dim modes = CType(program.Field("StatusModeCombo"), ToolStripSplitButton)
                    Dim normal As New ToolStripMenuItem("Normal")
                    modes.DropDownItems.Add(normal)
                    program.Invoke("StatusModeCombo_DropDownItemClicked", modes, New ToolStripItemClickedEventArgs(normal))

                    Assert.Equal(Services.ApplicationModeEnum.Normal, appMode)
                    Assert.Equal("Normal", config.Value("StationMode"))
                    Assert.Equal("Mode:  Normal", modes.Text)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub About_ShowsProductAndVersion()
        RunningProgram.Run(
            Sub(program)
                Dim shown As String = Nothing
                Using dialogs As New Dialogs(Sub(f)
                                                 Dim about = CType(f, frmAbout)
                                                 shown = about.Text & "|" & about.lblVersion.Text
                                                 about.btnOK.PerformClick()
                                             End Sub)
                    program.Invoke("AboutRendalorTestExecutiveToolStripMenuItem_Click", Nothing, EventArgs.Empty)
                End Using
                Assert.Equal("About Rendalor Test Executive|Version " & frmAbout.getServicePackageVersion("Rendalor Test Executive"), shown)
            End Sub)
    End Sub

    <Fact>
    Public Sub AppUpdater_ReadsTheTestLibraryAppcast()
        RunningProgram.Run(
            Sub(program)
                Dim appcast As String = Path.Combine(Path.GetTempPath(), "hjA-appcast-" & Guid.NewGuid().ToString("N") & ".xml")
                IO.File.WriteAllText(appcast, "<rss xmlns:sparkle=""http://www.andymatuschak.org/xml-namespaces/sparkle""><channel><item>" &
                                              "<enclosure url=""file:///x.msi"" sparkle:version=""99.0.0.0"" /></item></channel></rss>")
                Dim settings = Global.Rendalor.My.MySettings.Default
                settings("TLVersionInfo") = "Rendalor.TestLibrary.BenchtopVNACommonTestLibrary.dll;" & appcast
                settings("AppUpdateCheckFreq") = "1440"

                program.Invoke("updatedllSparkle")

                Dim updater = CType(program.Field("testLibUpdater"), AppLimit.NetSparkle.Sparkle)
                Dim waited As Integer = 0
                While updater.LatestVersion Is Nothing AndAlso waited < 5000
                    Threading.Thread.Sleep(50)
                    waited += 50
                End While
                updater.StopLoop()
                Assert.Equal("99.0.0.0", updater.LatestVersion)
                Assert.True(updater.UpdateAvailable)
            End Sub)
    End Sub

End Class
