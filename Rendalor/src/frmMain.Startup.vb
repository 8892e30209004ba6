' Startup code for the main test-executive form. The constructor shows the splash screen before
' the form loads. The Load handler then does the startup work: it archives last month's log, reads
' the settings and starts the update checks. It also checks registration, picks the application
' mode and opens the database adapter with its background sync thread, then starts the WCF service
' and builds the user interface. Any exception during Load ends the application. Layout places the
' toolstrips at fixed positions chosen by the application mode, and Shown calls CheckStation once
' the window first appears.
Option Strict On

Imports System
Imports System.Xml.Serialization
Imports System.Configuration
Imports System.IO
Imports System.Collections.Generic
Imports System.Drawing.Printing
Imports System.Management
Imports System.Drawing
Imports System.Timers
Imports System.Threading
Imports System.Net.NetworkInformation
Imports System.Security.AccessControl
Imports Rendalor.Services
Imports AppLimit.NetSparkle
Imports AppLimit.NetSparkle.Enums
Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports System.Linq


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' adapterStateLock
    ''' </summary>
    Private Shared adapterStateLock As New Object
    ''' <summary>
    ''' dbAdapter
    ''' </summary>
    Private WithEvents dbAdapter As Rendalor.DatabaseLibrary.Adapter
    ''' <summary>
    ''' Plain wrapper over _currentTestID, with no checks on the value.
    ''' </summary>
    Public Property CurrentTestID() As Integer
        Get
            Return _currentTestID
        End Get
        Set(ByVal value As Integer)
            _currentTestID = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the same adapter instance that Load hands to the background sync thread.
    ''' </summary>
    Public ReadOnly Property GetAdapter As Rendalor.DatabaseLibrary.Adapter
        Get
            Return Me.dbAdapter
        End Get
    End Property

    Private Shared isLightVisible As Boolean = False

#Region "constructor"

    Public Sub New()

        MyBase.New()

        ' This call is required by the designer.
        Me.InitializeComponent()
        ' A test library picked from the status strip's drop-down becomes the test-library folder.
        AddHandler StatusLabelTestLibrary.DropDownItemClicked, Sub(s, e) ToolStripTestLibraryClick(e.ClickedItem, e)
        ' The splash appears during construction, before Load runs; DoEvents lets it paint while
        ' the slow startup work is still ahead.
        SplashScreen.Show()
        Application.DoEvents()

    End Sub

#End Region

#Region "Functions/methods implemented from base class"


    ''' <summary>
    ''' The FormLoad event handler
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load

        Try
            Me.Cursor = Cursors.WaitCursor
            ' A thread's Name can be set only once, so this assignment must stay limited to the
            ' single Load call.
            Thread.CurrentThread.Name = UI_THREAD_NAME
            UpdateSplashScreen("Loading Test Executive...")

            testExecutive = Me

            Dim currentLogfile As String = My.Application.Log.DefaultFileLogWriter.FullLogFileName
            If File.Exists(currentLogfile) Then
                ' Remove drops the last four characters, such as ".log", and appends the previous
                ' month as "_year_month", with the month not zero-padded. A start in January gives
                ' the previous year and 12, because AddMonths rolls back across the year.
                Dim previousLogFile As String = currentLogfile.Remove(currentLogfile.Length - 4) & "_" & String.Format("{0}_{1}.txt", Now.AddMonths(-1).Year, Now.AddMonths(-1).Month)
                ' Archiving happens only on the first start in a month; later starts keep
                ' appending to the current log. RenameFile takes a bare file name.
                If Not File.Exists(previousLogFile) Then
                    ' Close existing log file to release the file handle
                    My.Application.Log.DefaultFileLogWriter.Close()
                    ' Rename log file to archive
                    My.Computer.FileSystem.RenameFile(currentLogfile, Path.GetFileName(previousLogFile))
                End If
            End If

            If GetProductName() = modGlobal.ProductName.PVS Then
                TabControlMain.TabPages.Remove(TabControlMain.TabPages("TabPageTestHistory"))
            End If

            WriteLog("*** LOG STARTING ***", TraceEventType.Information)
            WriteLog("Version " & FormatAssemblyDisplayVersion(My.Application.Info.Version), TraceEventType.Information)

            UpdateSplashScreen("Reading global settings...")
            ReadGlobalSettings()

            Dim toolbarCount As Integer = Me.UtilitiesToolStripMenuItem.DropDownItems.Count
            ' Hides a separator that would otherwise end the Utilities menu. An empty menu would
            ' give index -1 here, which throws, and the outer Catch then exits.
            If TypeOf Me.UtilitiesToolStripMenuItem.DropDownItems.Item(toolbarCount - 1) Is System.Windows.Forms.ToolStripSeparator Then
                Me.UtilitiesToolStripMenuItem.DropDownItems.Item(toolbarCount - 1).Visible = False
            End If

            If My.Settings.RunAppUpdater Then
                ateUpdater = New Sparkle(My.Settings.ATEVersionInfo)
                ateUpdater.ShowDiagnosticWindow = My.Settings.DebugAppUpdater
                ' Double.Parse reads AppUpdateCheckFreq as minutes; a non-numeric setting throws
                ' into the outer Catch and shuts down the application.
                ateUpdater.StartLoop(True, True, TimeSpan.FromMinutes(Double.Parse(My.Settings.AppUpdateCheckFreq)))
                updatedllSparkle()
            End If


            ' CSS code (registration) *************************
            myLicense = New OpenLicense("@@@@@@@@@@@@@O`@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@")
            ' Unregistered, the program ends here: Application.Exit closes the forms and End stops
            ' the rest of Load and the main window.
            If Not myLicense.IsRegistered Then
                frmRegisterMe.ShowDialog()
                WriteLog("The software is not registered.  Shutting down.", TraceEventType.Warning)
                Application.Exit()
                End
                ' end CSS code ************************************
            Else

                ' The install mode decides the application mode and the version shown on the
                ' splash. Service and Open installs both run in Service mode. Production parses
                ' the StationMode setting by name, so an unknown name throws. Any other install
                ' mode also throws.
                IMode = InstallMode()
                stationNameFile = Path.Combine(GetATEDataFolder, "StationName.txt")
                If IMode = InstallModeEnum.Service Then
                    appMode = ApplicationModeEnum.Service
                    SplashScreen.Version.Text = frmAbout.getServicePackageVersion("AACS")

                ElseIf IMode = InstallModeEnum.Production Then

                    appMode = CType(ApplicationModeEnum.Parse(GetType(ApplicationModeEnum), My.Settings.StationMode), ApplicationModeEnum)
                    SplashScreen.Version.Text = "Version " & FormatAssemblyDisplayVersion(My.Application.Info.Version)
                ElseIf IMode = InstallModeEnum.Open Then

                    appMode = ApplicationModeEnum.Service
                    SplashScreen.Version.Text = frmAbout.getServicePackageVersion(My.Settings.ProductName)

                Else
                    Throw New Exception("Invalid installation mode")
                End If

                ' Station type is derived only after appMode has been settled by one of the
                ' branches above.
                stnType = GetStationTypeFromAppMode(appMode)

                UpdateSplashScreen("Initializing database adapter...")
                If InitializeAdapter() Then
                    WriteLog("Starting background worker thread for synchronizing the local DB", TraceEventType.Information)
                    ' The sync thread starts only when the adapter initialized. It runs as a
                    ' background thread, so it does not keep the process alive on exit, and at
                    ' lowest priority so it does not compete with the UI. It gets the adapter as
                    ' its start argument.
                    Dim bkupLocalToDb As New Thread(AddressOf BkupLocalToDbThread)
                    bkupLocalToDb.SetApartmentState(ApartmentState.STA)
                    bkupLocalToDb.IsBackground = True
                    bkupLocalToDb.Priority = ThreadPriority.Lowest
                    bkupLocalToDb.Start(dbAdapter)
                End If

                flagContinueOnFailure = My.Settings.ContinueOnFailure
                ' The station manager and the empty lookup tables are set up before StartWCF, so
                ' they already exist once the service runs.
                stationMgr = StationManager.GetInstance
                workerLookup = New Dictionary(Of String, ExecutiveWorker)
                assetsInUse = New Dictionary(Of String, Dictionary(Of Long, List(Of List(Of Object))))
                UpdateSplashScreen("Starting WCF service...")
                If Not StartWCF() Then
                    WriteLog("Unable to start WCF service", TraceEventType.Error)
                    MsgBox("Unable to start WCF service", MsgBoxStyle.Critical, "Rendalor Test Executive")
                    Application.Exit()
                End If

                ' The splash closes before SetStationName may ask for a name. A missing or empty
                ' name read from StationName.txt triggers that prompt.
                SplashScreen.Close()
                stationName = ReadStationNameFromFile(stationNameFile)
                If String.IsNullOrEmpty(stationName) Then SetStationName()
                SetupUserInterface()

                Dim interfaceType As System.Enum = GetInterfaceType(cmbInterface.Text)

                ' Address and port fields are prefilled from settings only for the two TCP
                ' interface types; IsNothing guards an interface name that maps to no type.
                If (Not IsNothing(interfaceType)) AndAlso (interfaceType.Equals(GetInterfaceType("Tcpip")) Or interfaceType.Equals(GetInterfaceType("TcpipSocket"))) Then
                    txtAddress.Text = My.Settings.IPAddress
                    txtPort.Text = My.Settings.PortNumber
                End If

                busylight = New Busylight.SDK()

                Me.Cursor = Cursors.Default
                Application.DoEvents()
            End If
            ' Title and About text are set after the registration check. An unregistered start has
            ' already ended above, so only a registered start reaches here.
            Me.Text = WindowTitleFromProductName()
            AboutRendalorTestExecutiveToolStripMenuItem.Text = "About " & WindowTitleFromProductName()
        Catch ex As Exception
            ' Any startup failure is logged in full, reported with its message, and ends the
            ' application after closing the splash.
            WriteLog(ex.ToString, TraceEventType.Error)
            MsgBox("Unexpected problem occurred." & vbNewLine & vbNewLine & ex.Message & vbNewLine & vbNewLine & "Please contact support group.", MsgBoxStyle.Critical, "Rendalor Test Executive")
            SplashScreen.Close()
            Application.Exit()
        End Try
    End Sub

    ''' <summary>
    ''' Appends the long descriptive suffix only when ProductName contains the checked substring (a
    ''' case-sensitive Contains); otherwise the setting is returned unchanged.
    ''' </summary>
    Public Shared Function WindowTitleFromProductName() As String
        Dim tmp As String = My.Settings.ProductName
        If tmp.Contains("AACS") Then
            tmp = tmp & " (Rendalor Automated Calibration Software)"
        End If
        Return tmp
    End Function

#End Region

#Region "Form Controls"

    ''' <summary>
    ''' Rows are 36 pixels apart. MainToolStrip sits at (3,0), and the Service and Production strips
    ''' share the spot just right of it: with a width of 200, both go to (203,0). Calibration takes
    ''' row y=36. In Service mode the test-control strip goes to y=72; otherwise it shares y=36.
    ''' </summary>
    Private Sub frmMain_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles Me.Layout

        Dim tempLoc As System.Drawing.Point
        tempLoc.X = 3
        tempLoc.Y = 0
        MainToolStrip.Location = tempLoc

        Dim newLoc As System.Drawing.Point
        newLoc.X = MainToolStrip.Location.X + MainToolStrip.Width
        newLoc.Y = 0

        Dim tempLocY36 As System.Drawing.Point
        tempLocY36.X = 3
        tempLocY36.Y = 36

        Dim tempLocY72 As System.Drawing.Point
        tempLocY72.X = 3
        tempLocY72.Y = 72

        ServiceToolStrip.Location = newLoc
        ProductionToolStrip.Location = newLoc

        CalibrationControlToolStrip.Location = tempLocY36

        If appMode = ApplicationModeEnum.Service Then
            TestControlToolStrip.Location = tempLocY72
        Else
            TestControlToolStrip.Location = tempLocY36
        End If
    End Sub

#End Region

#Region "AppUpdater"

    Private Sub updatedllSparkle()
        Try
            ' TLVersionInfo holds comma-separated "file;url" pairs. An entry without exactly two
            ' parts, or whose file is missing, is skipped. The file name is joined directly onto
            ' DirTestLibrary, so that folder setting needs a trailing separator.
            For Each entry As String In My.Settings.TLVersionInfo.Split(","c)
                Dim split As String() = entry.Split(";"c)
                If split.Length = 2 AndAlso IO.File.Exists(My.Settings.DirTestLibrary & split(0).Trim) Then
                    ' Each matching entry replaces testLibUpdater, so the field keeps only the
                    ' last updater created.
                    testLibUpdater = New Sparkle(split(1), My.Settings.DirTestLibrary & split(0).Trim)
                    testLibUpdater.ShowDiagnosticWindow = My.Settings.DebugAppUpdater
                    testLibUpdater.StartLoop(True, True, TimeSpan.FromMinutes(Double.Parse(My.Settings.AppUpdateCheckFreq)))
                End If
            Next
        Catch ex As Exception
            ' The first exception stops the remaining entries, and only this generic message is
            ' shown.
            WriteLog("Please check Sparkle Configuration.", TraceEventType.Information)
            MsgBox("Please check Sparkle Configuration.", MsgBoxStyle.Critical, "Rendalor Test Executive")
        End Try
    End Sub
#End Region


#Region "Common Components"
    Private Shared testHistoryLock As New Object
    Private Shared stationMgrLock As New Object
#End Region

    ''' <summary>
    ''' Shown fires once, after Load has finished and the form is first displayed, so CheckStation
    ''' runs against the fully built interface.
    ''' </summary>
    Private Sub frmMain_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Me.CheckStation()
    End Sub
End Class
