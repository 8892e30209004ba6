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
        ''' <summary>
        ''' The config file the test domain started with; field initializers run before the
        ''' constructor body, so original captures its text before New overwrites it.
        ''' </summary>
        Public ReadOnly File As String = AppDomain.CurrentDomain.SetupInformation.ConfigurationFile
        ''' <summary>
        ''' Dispose writes this snapshot back, so later tests do not read this run's settings from
        ''' the domain's config.
        ''' </summary>
        Private ReadOnly original As String = IO.File.ReadAllText(File)

        Public Sub New()
            Dim doc As New XmlDocument
            doc.Load(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Rendalor.exe.config"))
            ' Each setting under applicationSettings gets the current in-memory My.Settings value
            ' of its name attribute, so the written file starts equal to what the running program
            ' holds.
            For Each setting As XmlElement In doc.SelectNodes("//applicationSettings//setting")
                setting.SelectSingleNode("value").InnerText = CStr(Global.Rendalor.My.MySettings.Default(setting.GetAttribute("name")))
            Next
            ' Saving over the domain's own config means that whatever the program later changes
            ' and reloads goes through this file, not the test host's.
            doc.Save(File)
        End Sub

        ''' <summary>
        ''' Rereads the file on each call, so it sees what the program saved after the constructor;
        ''' name goes into the XPath as is, and when no setting has that name SelectSingleNode gives
        ''' Nothing and reading InnerText throws, which fails the test.
        ''' </summary>
        Public Function Value(name As String) As String
            Dim doc As New XmlDocument
            doc.Load(File)
            Return doc.SelectSingleNode("//applicationSettings//setting[@name='" & name & "']/value").InnerText
        End Function

        ''' <summary>
        ''' The text is restored before Reload, so My.Settings drops this run's values; reloading
        ''' first would read them back again.
        ''' </summary>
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
        ''' <summary>
        ''' Message-box titles in the order they were closed; tests compare the whole list, e.g.
        ''' exactly {"Database Unavailable"}.
        ''' </summary>
        Public ReadOnly Titles As New List(Of String)
        ''' <summary>
        ''' The timer keeps ticking while a dialog stays open, so this set limits onDialog to one
        ''' call for each form instance.
        ''' </summary>
        Private ReadOnly seen As New HashSet(Of Form)
        ''' <summary>
        ''' A Windows Forms timer ticks through the message loop of the thread that made it; a modal
        ''' dialog's loop keeps pumping, so ticks arrive while the job is blocked showing that
        ''' dialog.
        ''' </summary>
        Private ReadOnly timer As New System.Windows.Forms.Timer With {.Interval = 100}

        Public Sub New(Optional onDialog As Action(Of Form) = Nothing)
            AddHandler timer.Tick, Sub()
                                       ' ToList copies OpenForms first, because closing a form
                                       ' inside the loop changes that collection.
                                       For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                           ' Hidden forms and the main window are skipped, so only
                                           ' the windows the job opens get answered.
                                           If Not f.Visible OrElse TypeOf f Is frmMain Then Continue For
                                           ' Message boxes are recognised by their type name,
                                           ' noted by title and closed; onDialog never sees them.
                                           If f.GetType().Name.Contains("MessageBox") Then
                                               Titles.Add(f.Text)
                                               f.Close()
                                           ElseIf seen.Add(f) AndAlso onDialog IsNot Nothing Then
                                               ' BeginInvoke posts onDialog to the form's queue, so
                                               ' the Tick handler returns before onDialog clicks a
                                               ' button that ends the dialog's ShowDialog.
                                               f.BeginInvoke(Sub() onDialog(f))
                                           End If
                                       Next
                                   End Sub
            timer.Start()
        End Sub

        ''' <summary>
        ''' Disposing the timer ends its ticks, so a later Dialogs in the same job (as in the
        ''' station-name loop) is the only one answering.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            timer.Dispose()
        End Sub
    End Class

    ''' <summary>
    ''' Two reflection steps: DeviceStatus1 on the main window, then rtbActivityLog on that control,
    ''' read as the log's current text.
    ''' </summary>
    Private Shared Function ActivityLog(program As RunningProgram) As String
        Return CType(RunningProgram.FieldOf(program.Field("DeviceStatus1"), "rtbActivityLog"), RichTextBox).Text
    End Function

    ''' <summary>An Access file (the OleDb stand-in) with the models table the start reads.</summary>
    Private Shared Function AccessDatabase() As String
        ' A new name on each call, so each test gets its own database file.
        Dim file As String = Path.Combine(Path.GetTempPath(), "hjA-" & Guid.NewGuid().ToString("N") & ".mdb")
        ' The file exists, empty, before Builder adds the Models table to it.
        IO.File.WriteAllBytes(file, {})
        ' Columns: a counter key, a 50-character text and a yes/no flag.
        Assert.True(New Builder().AddTableForAccessDBIfDoesNotExist(file, "Models", "ModelID counter, ModelDescription text(50), Service yesno"))
        Return file
    End Function

    <Fact>
    Public Sub Start_WithAnAccessDatabase_OpensTheAdapterOnTheFile()
        RunningProgram.Run(
            Sub(program)
                ' Start has already built an SQL adapter; these settings switch to Access, and the
                ' second InitializeAdapter builds the adapter again from them.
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
                                                 configure.txtServer.Text = "127.0.0.1," & StandInServer.FreePort()
                                                 configure.btnTestConn.PerformClick()
                                                 configure.btnCancel.PerformClick()
                                             End Sub)
                    ' The handler gets Nothing as sender; Invoke returns only after the Options
                    ' dialog closes, so Titles is complete when checked.
                    program.Invoke("OptionsToolStripMenuItem_Click", Nothing, EventArgs.Empty)
                    Assert.Equal({"Database Unavailable"}, dialogs.Titles)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub AdapterError_ShowsInTheActivityPane()
        RunningProgram.Run(
            Sub(program)
                ' An unknown column makes the call return False, and its error text must be in the
                ' activity log by the time it returns.
                Assert.False(program.Form.GetAdapter().SetCalibrationField(1, "NoSuchColumn", "1"))
                Dim log As String = ActivityLog(program)
                Assert.Contains("NoSuchColumn", log)
            End Sub)
    End Sub

    <Fact>
    Public Sub ScanGPIBBus_ReportsTheInstrumentsOnTheVisaBus()
        ' The outer Using keeps the GPIB0::7::INSTR resource named until after Run has joined its
        ' thread; address 7 is the one the log line must report.
        Using New FakeDut(New Dictionary(Of String, String) From {{"*IDN?", "Rendalor,MS4647B,1234567,1.0"}}, "GPIB0::7::INSTR")
            RunningProgram.Run(
                Sub(program)
                    ' Start leaves appMode at Simulation; the scan here runs in Normal.
                    appMode = Services.ApplicationModeEnum.Normal
                    program.Invoke("ScanGPIBBusToolStripMenuItem_Click", Nothing, EventArgs.Empty)
                    Dim log As String = ActivityLog(program)
                    Assert.Contains("Found 1 GPIB device(s)", log)
                    ' The *IDN? reply "Rendalor,MS4647B,1234567,1.0" must show as maker, model and
                    ' S/N, with the address from the resource.
                    Assert.Contains("Rendalor MS4647B (S/N: 1234567) at GPIB Address 7", log)
                End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub ScanUSBBus_ListsTheInstrumentOnTheVisaBus()
        Using New FakeDut(New Dictionary(Of String, String) From {{"*IDN?", "Rendalor,MS46122B,7654321,1.0"}}, "USB0::0x0B5B::0xFFF9::7654321::INSTR")
            RunningProgram.Run(
                Sub(program)
                    appMode = Services.ApplicationModeEnum.Normal
                    ' The interface drop-down is set to Usb before the scan.
                    CType(program.Field("cmbInterface"), ToolStripComboBox).Text = "Usb"
                    program.Invoke("btnScanUSB_Click", Nothing, EventArgs.Empty)
                    Dim log As String = ActivityLog(program)
                    Assert.Contains("Found 1 USB device(s)", log)
                    Assert.Contains("Rendalor MS46122B (S/N: 7654321)", log)
                    Dim devices = CType(program.Field("cmbUSBDevice"), ToolStripComboBox)
                    ' The first entry is a USBDevice holding the full resource string, while the
                    ' drop-down text shows only model and serial.
                    Assert.Equal("USB0::0x0B5B::0xFFF9::7654321::INSTR", CType(devices.Items(0), USBDevice).Address)
                    Assert.Equal("MS46122B (S/N: 7654321)", devices.Text)
                End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub ModeSwitch_ToNormal_IsSavedAndShown()
        RunningProgram.Run(
            Sub(program)
                ' Made inside the job, so the file carries the settings the constructor of
                ' RunningProgram set.
                Using config As New ProgramConfig()
                    Dim modes = CType(program.Field("StatusModeCombo"), ToolStripSplitButton)
                    Dim normal As New ToolStripMenuItem("Normal")
                    modes.DropDownItems.Add(normal)
                    ' A Normal item is added and the handler called with it, as a click in the
                    ' split button's drop-down would.
                    program.Invoke("StatusModeCombo_DropDownItemClicked", modes, New ToolStripItemClickedEventArgs(normal))

                    Assert.Equal(Services.ApplicationModeEnum.Normal, appMode)
                    ' Read back from the file, so the mode must have been saved, not only set in
                    ' appMode.
                    Assert.Equal("Normal", config.Value("StationMode"))
                    Assert.Equal("Mode:  Normal", modes.Text)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub StationName_TypedAtTheLabelIsSavedAndShown_CancelKeepsIt()
        RunningProgram.Run(
            Sub(program)
                Dim file = Path.Combine(Path.GetTempPath(), "StationName-" & Guid.NewGuid().ToString("N") & ".txt")
                program.SetField("stationNameFile", file)
                Dim label = CType(program.Field("StatusLabelStation"), ToolStripStatusLabel)
                ' First pass types BENCH-7 and clicks OK; second (Nothing) clicks Cancel. Both
                ' passes expect BENCH-7, so Cancel must leave the label and the file as the first
                ' pass set them.
                For Each answer In {"BENCH-7", Nothing}
                    Using dialogs As New Dialogs(Sub(f)
                                                     ' Single throws unless the dialog has exactly one
                                                     ' TextBox and exactly one button with the wanted
                                                     ' text.
                                                     Dim box = f.Controls.OfType(Of TextBox)().Single()
                                                     If answer IsNot Nothing Then box.Text = answer
                                                     f.Controls.OfType(Of Button)().Single(Function(b) b.Text = If(answer Is Nothing, "Cancel", "OK")).PerformClick()
                                                 End Sub)
                        program.Invoke("StatusLabelStation_DoubleClick", label, EventArgs.Empty)
                    End Using
                    Assert.Equal("Station: BENCH-7", label.Text)
                    Assert.Equal("BENCH-7", IO.File.ReadAllText(file).Trim())
                Next
                IO.File.Delete(file)
            End Sub)
    End Sub

    <Fact>
    Public Sub About_ShowsProductAndVersion()
        RunningProgram.Run(
            Sub(program)
                ' Filled by onDialog on the UI thread before Invoke returns, so it is set when
                ' compared.
                Dim shown As String = Nothing
                Using dialogs As New Dialogs(Sub(f)
                                                 Dim about = CType(f, frmAbout)
                                                 shown = about.Text & "|" & about.lblVersion.Text
                                                 about.btnOK.PerformClick()
                                             End Sub)
                    program.Invoke("AboutRendalorTestExecutiveToolStripMenuItem_Click", Nothing, EventArgs.Empty)
                End Using
                ' The version is whatever getServicePackageVersion gives for the product name, not
                ' a fixed string.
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
                ' The setting holds the library's file name, then ";" and the appcast's path.
                settings("TLVersionInfo") = "Rendalor.TestLibrary.BenchtopVNACommonTestLibrary.dll;" & appcast
                settings("AppUpdateCheckFreq") = "1440"

                program.Invoke("updatedllSparkle")

                Dim updater = CType(program.Field("testLibUpdater"), AppLimit.NetSparkle.Sparkle)
                Dim waited As Integer = 0
                ' The updater checks on its own loop, so this polls every 50 ms for at most 30000
                ' ms (600 checks); StopLoop then ends that loop before the job ends.
                While Not updater.UpdateAvailable AndAlso waited < 30000
                    Threading.Thread.Sleep(50)
                    waited += 50
                End While
                updater.StopLoop()
                Assert.Equal("99.0.0.0", updater.LatestVersion)
                Assert.True(updater.UpdateAvailable)
            End Sub)
    End Sub

    <Fact>
    Public Sub TestLibraryDropDown_PickedLibraryIsSavedAndReloaded()
        RunningProgram.Run(
            Sub(program)
                Using config As New ProgramConfig()
                    ' Ends with a separator, as the DirTestLibrary values in RunningProgram do;
                    ' the folder itself need not exist.
                    Dim folder As String = Path.Combine(Path.GetTempPath(), "hjF-library") & Path.DirectorySeparatorChar
                    Dim libraries = CType(program.Field("StatusLabelTestLibrary"), ToolStripDropDownButton)
                    ' The item's ToolTipText carries the folder, which the test expects saved as
                    ' DirTestLibrary.
                    Dim picked As New ToolStripMenuItem("Other library") With {.ToolTipText = folder}
                    libraries.DropDownItems.Add(picked)

                    picked.PerformClick()

                    Assert.Equal(folder, config.Value("DirTestLibrary"))
                    ' After a pick the drop-down button must be hidden.
                    Assert.False(libraries.Visible)
                End Using
            End Sub)
    End Sub

    ''' <summary>A plug-in as a site's global settings name it; Run notes the adapter it was handed.</summary>
    Public Class StationPlugIn
        Implements IATEPlugIn
        Public Property DatabaseAdapter As Adapter Implements IATEPlugIn.DatabaseAdapter
        Public Sub Run() Implements IATEPlugIn.Run
            ' AppDomain data carries the adapter back, since the program makes its own
            ' StationPlugIn from the copied file.
            AppDomain.CurrentDomain.SetData("StationPlugIn.Run", DatabaseAdapter)
        End Sub
    End Class

    <Fact>
    Public Sub PlugInMenuItem_FromTheGlobalSettings_RunsThePlugIn()
        ' The program looks for DirTestLibrary & "Plugins\" & file; where "\" is no separator (Mono on
        ' Linux), that names a file in DirTestLibrary itself.
        Dim plugin As String = AppDomain.CurrentDomain.BaseDirectory & "Plugins\Rendalor.Tests.dll"
        Directory.CreateDirectory(Path.GetDirectoryName(plugin))
        ' The test assembly itself is copied as the plug-in, so the file contains StationPlugIn;
        ' True overwrites a copy left by an earlier run.
        IO.File.Copy(GetType(StationPlugIn).Assembly.Location, plugin, True)
        Dim folder As String = Path.GetTempPath()
        Dim globalXml As String = Path.Combine(folder, "hjF-global-" & Guid.NewGuid().ToString("N") & ".xml")
        ' Every directory points at the temp folder, the updater entries are empty with frequency
        ' 0, and one menu, mnuPlugIns, holds the item "Station check" naming the copied file.
        IO.File.WriteAllText(globalXml,
            "<DATABASE><LOCATION NETWORK_ASSET_DB_DIRECTORY=""" & folder & """ FIRMWARE_PACKAGE_DB_DIRECTORY=""" & folder & """ REPORT_TEMPLATE_DIRECTORY=""" & folder &
            """ INSTALLER_DIRECTORY=""" & folder & """ LICENSE_DIRECTORY=""" & folder & """ />" &
            "<APP_UPDATER ATE_VERSIONINFO="""" TL_VERSIONINFO="""" APP_UPDATE_CHECK_FREQ=""0"" />" &
            "<PLUGIN><MENUITEM NAME=""mnuPlugIns"" TEXT=""Plug-ins""><ITEM TEXT=""Station check"" ASSEMBLY_FILE=""Rendalor.Tests.dll"" /></MENUITEM></PLUGIN></DATABASE>")
        Try
            RunningProgram.Run(
                Sub(program)
                    ' Set before ReadGlobalSettings so it reads this file.
                    Global.Rendalor.My.MySettings.Default("GlobalXML") = globalXml
                    ' No onDialog: message boxes are only noted and closed.
                    Using config As New ProgramConfig(), dialogs As New Dialogs()
                        program.Invoke("ReadGlobalSettings")
                        ' Under Mono, My.Settings.Reload gives the settings' defaults (the config read at
                        ' start is cached), so the folder the plug-ins live under is set again here.
                        Global.Rendalor.My.MySettings.Default("DirTestLibrary") = AppDomain.CurrentDomain.BaseDirectory
                        Dim menu = CType(CType(program.Field("MenuStrip"), MenuStrip).Items("mnuPlugIns"), ToolStripMenuItem)
                        ' The item is looked up by the key "Station check", so the program must
                        ' give it that Name.
                        menu.DropDownItems("Station check").PerformClick()

                        Assert.DoesNotContain("Station check", dialogs.Titles)
                        Assert.DoesNotContain("Load Plug-In Failed", dialogs.Titles)
                        ' The plug-in must have been handed the program's own adapter, not a new
                        ' one.
                        Assert.Same(program.Form.GetAdapter(), AppDomain.CurrentDomain.GetData("StationPlugIn.Run"))
                    End Using
                End Sub)
        Finally
            ' Runs even when Run rethrows a job's failure, so neither file stays behind.
            IO.File.Delete(globalXml)
            IO.File.Delete(plugin)
        End Try
    End Sub

End Class
