Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.MenuStrip = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TestToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProductionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UtilitiesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShipUtilityToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AssetUtilityToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CharUtilityToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator()
        Me.ReportsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ManufacturingTestReportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShippedTestReportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TestTimeReportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator()
        Me.CustomerTestReportOption99ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AccreditedCalTestReportOption97ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator16 = New System.Windows.Forms.ToolStripSeparator()
        Me.ScanGPIBBusToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator19 = New System.Windows.Forms.ToolStripSeparator()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutRendalorTestExecutiveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator25 = New System.Windows.Forms.ToolStripSeparator()
        Me.UpdateRendalorTestExecutiveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.StatusModeCombo = New System.Windows.Forms.ToolStripSplitButton()
        Me.StatusLabelTestLibrary = New System.Windows.Forms.ToolStripDropDownButton()
        Me.StatusLabelStation = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusLabelServer = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusLabelDatabase = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusLabelVersion = New System.Windows.Forms.ToolStripStatusLabel()
        Me.MainToolStrip = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.cmbInterface = New System.Windows.Forms.ToolStripComboBox()
        Me.btnScanUSB = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.lblDUTAddress = New System.Windows.Forms.ToolStripLabel()
        Me.txtAddress = New System.Windows.Forms.ToolStripTextBox()
        Me.cmbUSBDevice = New System.Windows.Forms.ToolStripComboBox()
        Me.lblPort = New System.Windows.Forms.ToolStripLabel()
        Me.txtPort = New System.Windows.Forms.ToolStripTextBox()
        Me.tabDevices = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.lblTestHistory = New System.Windows.Forms.Label()
        Me.TabControlMain = New System.Windows.Forms.TabControl()
        Me.TabPageTestStatus = New System.Windows.Forms.TabPage()
        Me.lblTestStatus = New System.Windows.Forms.Label()
        Me.TabPageTestHistory = New System.Windows.Forms.TabPage()
        Me.TestHistorySplitContainer = New System.Windows.Forms.SplitContainer()
        Me.ToolStripFilter = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel3 = New System.Windows.Forms.ToolStripLabel()
        Me.cmbModelNumFilter = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripLabel4 = New System.Windows.Forms.ToolStripLabel()
        Me.cmbSerialNumFilter = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsBtnClearFilters = New System.Windows.Forms.ToolStripButton()
        Me.DataGridViewHistory = New System.Windows.Forms.DataGridView()
        Me.TopToolStripContainer = New System.Windows.Forms.ToolStripContainer()
        Me.ProductionToolStrip = New System.Windows.Forms.ToolStrip()
        Me.btnAddDUT = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator20 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnRemoveDUT = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator21 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnReload = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator22 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnViewData = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator23 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnViewSpecs = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator24 = New System.Windows.Forms.ToolStripSeparator()
        Me.ServiceToolStrip = New System.Windows.Forms.ToolStrip()
        Me.btnStart = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator17 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnNewCal = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnOpenCal = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnClose = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnFinish = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnViewReport = New System.Windows.Forms.ToolStripButton()
        Me.TestControlToolStrip = New System.Windows.Forms.ToolStrip()
        Me.btnRunTest = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnAbortTest = New System.Windows.Forms.ToolStripButton()
        Me.CalibrationControlToolStrip = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel5 = New System.Windows.Forms.ToolStripLabel()
        Me.txtCalStep = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnPrevCalStep = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnNextCalStep = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnAbortCal = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnEditCalInfo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnToolMode = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator18 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnVerifMode = New System.Windows.Forms.ToolStripButton()
        Me.DeviceStatus1 = New Rendalor.DeviceStatus()
        Me.MenuStrip.SuspendLayout()
        Me.StatusStrip.SuspendLayout()
        Me.MainToolStrip.SuspendLayout()
        Me.tabDevices.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabControlMain.SuspendLayout()
        Me.TabPageTestStatus.SuspendLayout()
        Me.TabPageTestHistory.SuspendLayout()
        CType(Me.TestHistorySplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TestHistorySplitContainer.Panel1.SuspendLayout()
        Me.TestHistorySplitContainer.Panel2.SuspendLayout()
        Me.TestHistorySplitContainer.SuspendLayout()
        Me.ToolStripFilter.SuspendLayout()
        CType(Me.DataGridViewHistory, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TopToolStripContainer.ContentPanel.SuspendLayout()
        Me.TopToolStripContainer.TopToolStripPanel.SuspendLayout()
        Me.TopToolStripContainer.SuspendLayout()
        Me.ProductionToolStrip.SuspendLayout()
        Me.ServiceToolStrip.SuspendLayout()
        Me.TestControlToolStrip.SuspendLayout()
        Me.CalibrationControlToolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip
        '
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.TestToolStripMenuItem, Me.UtilitiesToolStripMenuItem, Me.ReportsToolStripMenuItem, Me.ToolsToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip.Name = "MenuStrip"
        Me.MenuStrip.Size = New System.Drawing.Size(1045, 24)
        Me.MenuStrip.TabIndex = 0
        Me.MenuStrip.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(92, 22)
        Me.ExitToolStripMenuItem.Text = "E&xit"
        '
        'TestToolStripMenuItem
        '
        Me.TestToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ProductionToolStripMenuItem})
        Me.TestToolStripMenuItem.Name = "TestToolStripMenuItem"
        Me.TestToolStripMenuItem.Size = New System.Drawing.Size(41, 20)
        Me.TestToolStripMenuItem.Text = "&Test"
        Me.TestToolStripMenuItem.Visible = False
        '
        'ProductionToolStripMenuItem
        '
        Me.ProductionToolStripMenuItem.Name = "ProductionToolStripMenuItem"
        Me.ProductionToolStripMenuItem.Size = New System.Drawing.Size(133, 22)
        Me.ProductionToolStripMenuItem.Text = "&Production"
        Me.ProductionToolStripMenuItem.Visible = False
        '
        'UtilitiesToolStripMenuItem
        '
        Me.UtilitiesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ShipUtilityToolStripMenuItem, Me.AssetUtilityToolStripMenuItem, Me.CharUtilityToolStripMenuItem, Me.ToolStripSeparator15})
        Me.UtilitiesToolStripMenuItem.Name = "UtilitiesToolStripMenuItem"
        Me.UtilitiesToolStripMenuItem.Size = New System.Drawing.Size(58, 20)
        Me.UtilitiesToolStripMenuItem.Text = "&Utilities"
        '
        'ShipUtilityToolStripMenuItem
        '
        Me.ShipUtilityToolStripMenuItem.Name = "ShipUtilityToolStripMenuItem"
        Me.ShipUtilityToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.ShipUtilityToolStripMenuItem.Text = "&Ship Utility"
        Me.ShipUtilityToolStripMenuItem.Visible = False
        '
        'AssetUtilityToolStripMenuItem
        '
        Me.AssetUtilityToolStripMenuItem.Name = "AssetUtilityToolStripMenuItem"
        Me.AssetUtilityToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.AssetUtilityToolStripMenuItem.Text = "&Asset Utility"
        '
        'CharUtilityToolStripMenuItem
        '
        Me.CharUtilityToolStripMenuItem.Name = "CharUtilityToolStripMenuItem"
        Me.CharUtilityToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.CharUtilityToolStripMenuItem.Text = "&Characterization Utility"
        Me.CharUtilityToolStripMenuItem.Visible = False
        '
        'ToolStripSeparator15
        '
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        Me.ToolStripSeparator15.Size = New System.Drawing.Size(191, 6)
        '
        'ReportsToolStripMenuItem
        '
        Me.ReportsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ManufacturingTestReportToolStripMenuItem, Me.ShippedTestReportToolStripMenuItem, Me.TestTimeReportToolStripMenuItem, Me.ToolStripSeparator14, Me.CustomerTestReportOption99ToolStripMenuItem, Me.AccreditedCalTestReportOption97ToolStripMenuItem})
        Me.ReportsToolStripMenuItem.Name = "ReportsToolStripMenuItem"
        Me.ReportsToolStripMenuItem.Size = New System.Drawing.Size(59, 20)
        Me.ReportsToolStripMenuItem.Text = "&Reports"
        Me.ReportsToolStripMenuItem.Visible = False
        '
        'ManufacturingTestReportToolStripMenuItem
        '
        Me.ManufacturingTestReportToolStripMenuItem.Name = "ManufacturingTestReportToolStripMenuItem"
        Me.ManufacturingTestReportToolStripMenuItem.Size = New System.Drawing.Size(286, 22)
        Me.ManufacturingTestReportToolStripMenuItem.Text = "&Manufacturing Test Report (Production)"
        Me.ManufacturingTestReportToolStripMenuItem.Visible = False
        '
        'ShippedTestReportToolStripMenuItem
        '
        Me.ShippedTestReportToolStripMenuItem.Name = "ShippedTestReportToolStripMenuItem"
        Me.ShippedTestReportToolStripMenuItem.Size = New System.Drawing.Size(286, 22)
        Me.ShippedTestReportToolStripMenuItem.Text = "Manufacturing Test Report (&Shipped)"
        Me.ShippedTestReportToolStripMenuItem.Visible = False
        '
        'TestTimeReportToolStripMenuItem
        '
        Me.TestTimeReportToolStripMenuItem.Name = "TestTimeReportToolStripMenuItem"
        Me.TestTimeReportToolStripMenuItem.Size = New System.Drawing.Size(286, 22)
        Me.TestTimeReportToolStripMenuItem.Text = "&Test Time Report"
        Me.TestTimeReportToolStripMenuItem.Visible = False
        '
        'ToolStripSeparator14
        '
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        Me.ToolStripSeparator14.Size = New System.Drawing.Size(283, 6)
        '
        'CustomerTestReportOption99ToolStripMenuItem
        '
        Me.CustomerTestReportOption99ToolStripMenuItem.Name = "CustomerTestReportOption99ToolStripMenuItem"
        Me.CustomerTestReportOption99ToolStripMenuItem.Size = New System.Drawing.Size(286, 22)
        Me.CustomerTestReportOption99ToolStripMenuItem.Text = "&Customer Test Report (Option 99)"
        Me.CustomerTestReportOption99ToolStripMenuItem.Visible = False
        '
        'AccreditedCalTestReportOption97ToolStripMenuItem
        '
        Me.AccreditedCalTestReportOption97ToolStripMenuItem.Name = "AccreditedCalTestReportOption97ToolStripMenuItem"
        Me.AccreditedCalTestReportOption97ToolStripMenuItem.Size = New System.Drawing.Size(286, 22)
        Me.AccreditedCalTestReportOption97ToolStripMenuItem.Text = "&Accredited Cal Test Report (Option 97)"
        Me.AccreditedCalTestReportOption97ToolStripMenuItem.Visible = False
        '
        'ToolsToolStripMenuItem
        '
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OptionsToolStripMenuItem, Me.ToolStripSeparator16, Me.ScanGPIBBusToolStripMenuItem, Me.ToolStripSeparator19})
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        Me.ToolsToolStripMenuItem.Size = New System.Drawing.Size(48, 20)
        Me.ToolsToolStripMenuItem.Text = "T&ools"
        Me.ToolsToolStripMenuItem.Visible = False
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.OptionsToolStripMenuItem.Text = "&Configure Station..."
        Me.OptionsToolStripMenuItem.Visible = False
        '
        'ToolStripSeparator16
        '
        Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
        Me.ToolStripSeparator16.Size = New System.Drawing.Size(173, 6)
        '
        'ScanGPIBBusToolStripMenuItem
        '
        Me.ScanGPIBBusToolStripMenuItem.Name = "ScanGPIBBusToolStripMenuItem"
        Me.ScanGPIBBusToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.ScanGPIBBusToolStripMenuItem.Text = "&Scan GPIB Bus"
        Me.ScanGPIBBusToolStripMenuItem.Visible = False
        '
        'ToolStripSeparator19
        '
        Me.ToolStripSeparator19.Name = "ToolStripSeparator19"
        Me.ToolStripSeparator19.Size = New System.Drawing.Size(173, 6)
        Me.ToolStripSeparator19.Visible = False
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutRendalorTestExecutiveToolStripMenuItem, Me.ToolStripSeparator25, Me.UpdateRendalorTestExecutiveToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'AboutRendalorTestExecutiveToolStripMenuItem
        '
        Me.AboutRendalorTestExecutiveToolStripMenuItem.Name = "AboutRendalorTestExecutiveToolStripMenuItem"
        Me.AboutRendalorTestExecutiveToolStripMenuItem.Size = New System.Drawing.Size(230, 22)
        Me.AboutRendalorTestExecutiveToolStripMenuItem.Text = "&About Rendalor Test Executive"
        '
        'ToolStripSeparator25
        '
        Me.ToolStripSeparator25.Name = "ToolStripSeparator25"
        Me.ToolStripSeparator25.Size = New System.Drawing.Size(227, 6)
        '
        'UpdateRendalorTestExecutiveToolStripMenuItem
        '
        Me.UpdateRendalorTestExecutiveToolStripMenuItem.Name = "UpdateRendalorTestExecutiveToolStripMenuItem"
        Me.UpdateRendalorTestExecutiveToolStripMenuItem.Size = New System.Drawing.Size(230, 22)
        Me.UpdateRendalorTestExecutiveToolStripMenuItem.Text = "&Update Rendalor Test Executive"
        Me.UpdateRendalorTestExecutiveToolStripMenuItem.Visible = False
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusModeCombo, Me.StatusLabelTestLibrary, Me.StatusLabelStation, Me.StatusLabelServer, Me.StatusLabelDatabase, Me.StatusLabelVersion})
        Me.StatusStrip.Location = New System.Drawing.Point(0, 657)
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.Size = New System.Drawing.Size(1045, 24)
        Me.StatusStrip.TabIndex = 1
        Me.StatusStrip.Text = "StatusStrip1"
        '
        'StatusModeCombo
        '
        Me.StatusModeCombo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.StatusModeCombo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.StatusModeCombo.Name = "StatusModeCombo"
        Me.StatusModeCombo.Size = New System.Drawing.Size(103, 22)
        Me.StatusModeCombo.Text = "Mode:  Normal"
        Me.StatusModeCombo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.StatusModeCombo.ToolTipText = "Select Application Mode"
        Me.StatusModeCombo.Visible = False
        '
        'StatusLabelTestLibrary
        '
        Me.StatusLabelTestLibrary.Name = "StatusLabelTestLibrary"
        Me.StatusLabelTestLibrary.Size = New System.Drawing.Size(87, 22)
        Me.StatusLabelTestLibrary.Text = "Test Library: "
        Me.StatusLabelTestLibrary.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.StatusLabelTestLibrary.Visible = False
        '
        'StatusLabelStation
        '
        Me.StatusLabelStation.BorderSides = CType((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.StatusLabelStation.DoubleClickEnabled = True
        Me.StatusLabelStation.Name = "StatusLabelStation"
        Me.StatusLabelStation.Size = New System.Drawing.Size(94, 19)
        Me.StatusLabelStation.Text = "Station: AMS 01"
        Me.StatusLabelStation.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'StatusLabelServer
        '
        Me.StatusLabelServer.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.StatusLabelServer.Name = "StatusLabelServer"
        Me.StatusLabelServer.Size = New System.Drawing.Size(128, 19)
        Me.StatusLabelServer.Text = "Server: app-server.example"
        Me.StatusLabelServer.Visible = False
        '
        'StatusLabelDatabase
        '
        Me.StatusLabelDatabase.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.StatusLabelDatabase.Name = "StatusLabelDatabase"
        Me.StatusLabelDatabase.Size = New System.Drawing.Size(539, 19)
        Me.StatusLabelDatabase.Spring = True
        Me.StatusLabelDatabase.Text = "Database: SITEMASTER"
        Me.StatusLabelDatabase.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.StatusLabelDatabase.Visible = False
        '
        'StatusLabelVersion
        '
        Me.StatusLabelVersion.Name = "StatusLabelVersion"
        Me.StatusLabelVersion.Size = New System.Drawing.Size(48, 19)
        Me.StatusLabelVersion.Text = "version:"
        '
        'MainToolStrip
        '
        Me.MainToolStrip.Dock = System.Windows.Forms.DockStyle.None
        Me.MainToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.cmbInterface, Me.btnScanUSB, Me.ToolStripSeparator5, Me.lblDUTAddress, Me.txtAddress, Me.cmbUSBDevice, Me.lblPort, Me.txtPort})
        Me.MainToolStrip.Location = New System.Drawing.Point(3, 72)
        Me.MainToolStrip.Name = "MainToolStrip"
        Me.MainToolStrip.Size = New System.Drawing.Size(421, 36)
        Me.MainToolStrip.TabIndex = 2
        Me.MainToolStrip.Text = "ToolStrip1"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.AutoSize = False
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(90, 33)
        Me.ToolStripLabel1.Text = "Select Interface:"
        '
        'cmbInterface
        '
        Me.cmbInterface.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cmbInterface.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbInterface.AutoSize = False
        Me.cmbInterface.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbInterface.Margin = New System.Windows.Forms.Padding(5, 0, 1, 0)
        Me.cmbInterface.Name = "cmbInterface"
        Me.cmbInterface.Size = New System.Drawing.Size(90, 23)
        '
        'btnScanUSB
        '
        Me.btnScanUSB.AutoSize = False
        Me.btnScanUSB.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnScanUSB.Image = CType(resources.GetObject("btnScanUSB.Image"), System.Drawing.Image)
        Me.btnScanUSB.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnScanUSB.Name = "btnScanUSB"
        Me.btnScanUSB.Size = New System.Drawing.Size(23, 33)
        Me.btnScanUSB.Text = "Re-scan USB Bus for VISA compliant devices"
        Me.btnScanUSB.ToolTipText = "Find VISA compliant USB devices"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Margin = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 36)
        '
        'lblDUTAddress
        '
        Me.lblDUTAddress.AutoSize = False
        Me.lblDUTAddress.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblDUTAddress.Name = "lblDUTAddress"
        Me.lblDUTAddress.Size = New System.Drawing.Size(52, 23)
        Me.lblDUTAddress.Text = "Address:"
        '
        'txtAddress
        '
        Me.txtAddress.AutoSize = False
        Me.txtAddress.Name = "txtAddress"
        Me.txtAddress.Size = New System.Drawing.Size(120, 23)
        Me.txtAddress.Text = "10.0.0.0"
        '
        'cmbUSBDevice
        '
        Me.cmbUSBDevice.AutoSize = False
        Me.cmbUSBDevice.Name = "cmbUSBDevice"
        Me.cmbUSBDevice.Size = New System.Drawing.Size(150, 23)
        Me.cmbUSBDevice.Visible = False
        '
        'lblPort
        '
        Me.lblPort.AutoSize = False
        Me.lblPort.Name = "lblPort"
        Me.lblPort.Size = New System.Drawing.Size(32, 33)
        Me.lblPort.Text = "Port:"
        Me.lblPort.Visible = False
        '
        'txtPort
        '
        Me.txtPort.AutoSize = False
        Me.txtPort.Name = "txtPort"
        Me.txtPort.Size = New System.Drawing.Size(50, 36)
        Me.txtPort.Text = "9001"
        Me.txtPort.Visible = False
        '
        'tabDevices
        '
        Me.tabDevices.Controls.Add(Me.TabPage1)
        Me.tabDevices.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabDevices.Location = New System.Drawing.Point(3, 27)
        Me.tabDevices.Name = "tabDevices"
        Me.tabDevices.SelectedIndex = 0
        Me.tabDevices.Size = New System.Drawing.Size(1025, 460)
        Me.tabDevices.TabIndex = 9
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.DeviceStatus1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = DEFAULT_TAB_PAGE_NAME
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(2)
        Me.TabPage1.Size = New System.Drawing.Size(1017, 434)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'lblTestHistory
        '
        Me.lblTestHistory.BackColor = System.Drawing.Color.SteelBlue
        Me.lblTestHistory.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTestHistory.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblTestHistory.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTestHistory.ForeColor = System.Drawing.Color.White
        Me.lblTestHistory.Location = New System.Drawing.Point(0, 0)
        Me.lblTestHistory.Name = "lblTestHistory"
        Me.lblTestHistory.Size = New System.Drawing.Size(1025, 24)
        Me.lblTestHistory.TabIndex = 9
        Me.lblTestHistory.Text = "Test History"
        Me.lblTestHistory.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TabControlMain
        '
        Me.TabControlMain.Appearance = System.Windows.Forms.TabAppearance.FlatButtons
        Me.TabControlMain.Controls.Add(Me.TabPageTestStatus)
        Me.TabControlMain.Controls.Add(Me.TabPageTestHistory)
        Me.TabControlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlMain.Location = New System.Drawing.Point(0, 0)
        Me.TabControlMain.Name = "TabControlMain"
        Me.TabControlMain.SelectedIndex = 0
        Me.TabControlMain.Size = New System.Drawing.Size(1041, 521)
        Me.TabControlMain.TabIndex = 10
        '
        'TabPageTestStatus
        '
        Me.TabPageTestStatus.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TabPageTestStatus.Controls.Add(Me.tabDevices)
        Me.TabPageTestStatus.Controls.Add(Me.lblTestStatus)
        Me.TabPageTestStatus.Location = New System.Drawing.Point(4, 25)
        Me.TabPageTestStatus.Name = "TabPageTestStatus"
        Me.TabPageTestStatus.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageTestStatus.Size = New System.Drawing.Size(1033, 492)
        Me.TabPageTestStatus.TabIndex = 0
        Me.TabPageTestStatus.Text = "Test Status"
        Me.TabPageTestStatus.UseVisualStyleBackColor = True
        '
        'lblTestStatus
        '
        Me.lblTestStatus.BackColor = System.Drawing.Color.SteelBlue
        Me.lblTestStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTestStatus.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblTestStatus.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTestStatus.ForeColor = System.Drawing.Color.White
        Me.lblTestStatus.Location = New System.Drawing.Point(3, 3)
        Me.lblTestStatus.Name = "lblTestStatus"
        Me.lblTestStatus.Size = New System.Drawing.Size(1025, 24)
        Me.lblTestStatus.TabIndex = 10
        Me.lblTestStatus.Text = "Test Status"
        Me.lblTestStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TabPageTestHistory
        '
        Me.TabPageTestHistory.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TabPageTestHistory.Controls.Add(Me.TestHistorySplitContainer)
        Me.TabPageTestHistory.Location = New System.Drawing.Point(4, 25)
        Me.TabPageTestHistory.Name = "TabPageTestHistory"
        Me.TabPageTestHistory.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageTestHistory.Size = New System.Drawing.Size(1033, 492)
        Me.TabPageTestHistory.TabIndex = 1
        Me.TabPageTestHistory.Text = "Test History"
        Me.TabPageTestHistory.UseVisualStyleBackColor = True
        '
        'TestHistorySplitContainer
        '
        Me.TestHistorySplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TestHistorySplitContainer.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.TestHistorySplitContainer.Location = New System.Drawing.Point(3, 3)
        Me.TestHistorySplitContainer.Name = "TestHistorySplitContainer"
        Me.TestHistorySplitContainer.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'TestHistorySplitContainer.Panel1
        '
        Me.TestHistorySplitContainer.Panel1.Controls.Add(Me.ToolStripFilter)
        Me.TestHistorySplitContainer.Panel1.Controls.Add(Me.lblTestHistory)
        '
        'TestHistorySplitContainer.Panel2
        '
        Me.TestHistorySplitContainer.Panel2.Controls.Add(Me.DataGridViewHistory)
        Me.TestHistorySplitContainer.Size = New System.Drawing.Size(1025, 484)
        Me.TestHistorySplitContainer.SplitterDistance = 49
        Me.TestHistorySplitContainer.SplitterWidth = 1
        Me.TestHistorySplitContainer.TabIndex = 17
        '
        'ToolStripFilter
        '
        Me.ToolStripFilter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ToolStripFilter.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel3, Me.cmbModelNumFilter, Me.ToolStripSeparator3, Me.ToolStripLabel4, Me.cmbSerialNumFilter, Me.ToolStripSeparator8, Me.tsBtnClearFilters})
        Me.ToolStripFilter.Location = New System.Drawing.Point(0, 24)
        Me.ToolStripFilter.Name = "ToolStripFilter"
        Me.ToolStripFilter.Size = New System.Drawing.Size(1025, 25)
        Me.ToolStripFilter.TabIndex = 15
        Me.ToolStripFilter.Text = "ToolStrip4"
        '
        'ToolStripLabel3
        '
        Me.ToolStripLabel3.Name = "ToolStripLabel3"
        Me.ToolStripLabel3.Size = New System.Drawing.Size(91, 22)
        Me.ToolStripLabel3.Text = "Model Number "
        '
        'cmbModelNumFilter
        '
        Me.cmbModelNumFilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbModelNumFilter.Name = "cmbModelNumFilter"
        Me.cmbModelNumFilter.Size = New System.Drawing.Size(100, 25)
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Margin = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripLabel4
        '
        Me.ToolStripLabel4.Name = "ToolStripLabel4"
        Me.ToolStripLabel4.Size = New System.Drawing.Size(85, 22)
        Me.ToolStripLabel4.Text = "Serial Number "
        '
        'cmbSerialNumFilter
        '
        Me.cmbSerialNumFilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSerialNumFilter.Name = "cmbSerialNumFilter"
        Me.cmbSerialNumFilter.Size = New System.Drawing.Size(100, 25)
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Margin = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(6, 25)
        '
        'tsBtnClearFilters
        '
        Me.tsBtnClearFilters.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsBtnClearFilters.Image = CType(resources.GetObject("tsBtnClearFilters.Image"), System.Drawing.Image)
        Me.tsBtnClearFilters.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsBtnClearFilters.Name = "tsBtnClearFilters"
        Me.tsBtnClearFilters.Size = New System.Drawing.Size(72, 22)
        Me.tsBtnClearFilters.Text = "Clear Filters"
        Me.tsBtnClearFilters.ToolTipText = "Clear Model Number & Serial Number Filters"
        '
        'DataGridViewHistory
        '
        Me.DataGridViewHistory.AllowUserToAddRows = False
        Me.DataGridViewHistory.AllowUserToDeleteRows = False
        Me.DataGridViewHistory.AllowUserToResizeRows = False
        Me.DataGridViewHistory.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.DataGridViewHistory.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewHistory.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridViewHistory.Location = New System.Drawing.Point(0, 0)
        Me.DataGridViewHistory.Name = "DataGridViewHistory"
        Me.DataGridViewHistory.RowHeadersVisible = False
        Me.DataGridViewHistory.Size = New System.Drawing.Size(1025, 434)
        Me.DataGridViewHistory.TabIndex = 16
        '
        'TopToolStripContainer
        '
        Me.TopToolStripContainer.BottomToolStripPanelVisible = False
        '
        'TopToolStripContainer.ContentPanel
        '
        Me.TopToolStripContainer.ContentPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TopToolStripContainer.ContentPanel.Controls.Add(Me.TabControlMain)
        Me.TopToolStripContainer.ContentPanel.Size = New System.Drawing.Size(1045, 525)
        Me.TopToolStripContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TopToolStripContainer.LeftToolStripPanelVisible = False
        Me.TopToolStripContainer.Location = New System.Drawing.Point(0, 24)
        Me.TopToolStripContainer.Name = "TopToolStripContainer"
        Me.TopToolStripContainer.RightToolStripPanelVisible = False
        Me.TopToolStripContainer.Size = New System.Drawing.Size(1045, 633)
        Me.TopToolStripContainer.TabIndex = 12
        Me.TopToolStripContainer.Text = "ToolStripContainer1"
        '
        'TopToolStripContainer.TopToolStripPanel
        '
        Me.TopToolStripContainer.TopToolStripPanel.BackColor = System.Drawing.Color.LightSteelBlue
        Me.TopToolStripContainer.TopToolStripPanel.Controls.Add(Me.ProductionToolStrip)
        Me.TopToolStripContainer.TopToolStripPanel.Controls.Add(Me.ServiceToolStrip)
        Me.TopToolStripContainer.TopToolStripPanel.Controls.Add(Me.TestControlToolStrip)
        Me.TopToolStripContainer.TopToolStripPanel.Controls.Add(Me.CalibrationControlToolStrip)
        Me.TopToolStripContainer.TopToolStripPanel.Controls.Add(Me.MainToolStrip)
        '
        'ProductionToolStrip
        '
        Me.ProductionToolStrip.Dock = System.Windows.Forms.DockStyle.None
        Me.ProductionToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnAddDUT, Me.ToolStripSeparator20, Me.btnRemoveDUT, Me.ToolStripSeparator21, Me.btnReload, Me.ToolStripSeparator22, Me.btnViewData, Me.ToolStripSeparator23, Me.btnViewSpecs, Me.ToolStripSeparator24})
        Me.ProductionToolStrip.Location = New System.Drawing.Point(3, 0)
        Me.ProductionToolStrip.Name = "ProductionToolStrip"
        Me.ProductionToolStrip.Size = New System.Drawing.Size(42, 25)
        Me.ProductionToolStrip.TabIndex = 5
        Me.ProductionToolStrip.Text = "ToolStrip1"
        Me.ProductionToolStrip.Visible = False
        '
        'btnAddDUT
        '
        Me.btnAddDUT.AutoSize = False
        Me.btnAddDUT.Image = CType(resources.GetObject("btnAddDUT.Image"), System.Drawing.Image)
        Me.btnAddDUT.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnAddDUT.Name = "btnAddDUT"
        Me.btnAddDUT.Size = New System.Drawing.Size(100, 33)
        Me.btnAddDUT.Text = "Add DUT"
        Me.btnAddDUT.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnAddDUT.ToolTipText = "Add Device Under Test (DUT)"
        Me.btnAddDUT.Visible = False
        '
        'ToolStripSeparator20
        '
        Me.ToolStripSeparator20.Name = "ToolStripSeparator20"
        Me.ToolStripSeparator20.Size = New System.Drawing.Size(6, 25)
        '
        'btnRemoveDUT
        '
        Me.btnRemoveDUT.AutoSize = False
        Me.btnRemoveDUT.Image = CType(resources.GetObject("btnRemoveDUT.Image"), System.Drawing.Image)
        Me.btnRemoveDUT.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnRemoveDUT.Name = "btnRemoveDUT"
        Me.btnRemoveDUT.Size = New System.Drawing.Size(100, 33)
        Me.btnRemoveDUT.Text = "Remove DUT"
        Me.btnRemoveDUT.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnRemoveDUT.ToolTipText = "Remove Device Under Test (DUT) on the active tab"
        Me.btnRemoveDUT.Visible = False
        '
        'ToolStripSeparator21
        '
        Me.ToolStripSeparator21.Name = "ToolStripSeparator21"
        Me.ToolStripSeparator21.Size = New System.Drawing.Size(6, 25)
        '
        'btnReload
        '
        Me.btnReload.AutoSize = False
        Me.btnReload.Image = CType(resources.GetObject("btnReload.Image"), System.Drawing.Image)
        Me.btnReload.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnReload.Name = "btnReload"
        Me.btnReload.Size = New System.Drawing.Size(100, 33)
        Me.btnReload.Text = "Reload"
        Me.btnReload.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnReload.ToolTipText = "Reload Device Under Test status on the active tab"
        Me.btnReload.Visible = False
        '
        'ToolStripSeparator22
        '
        Me.ToolStripSeparator22.Name = "ToolStripSeparator22"
        Me.ToolStripSeparator22.Size = New System.Drawing.Size(6, 25)
        '
        'btnViewData
        '
        Me.btnViewData.AutoSize = False
        Me.btnViewData.Image = CType(resources.GetObject("btnViewData.Image"), System.Drawing.Image)
        Me.btnViewData.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnViewData.Name = "btnViewData"
        Me.btnViewData.Size = New System.Drawing.Size(100, 33)
        Me.btnViewData.Text = "View Data"
        Me.btnViewData.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnViewData.Visible = False
        '
        'ToolStripSeparator23
        '
        Me.ToolStripSeparator23.Name = "ToolStripSeparator23"
        Me.ToolStripSeparator23.Size = New System.Drawing.Size(6, 25)
        '
        'btnViewSpecs
        '
        Me.btnViewSpecs.AutoSize = False
        Me.btnViewSpecs.Image = CType(resources.GetObject("btnViewSpecs.Image"), System.Drawing.Image)
        Me.btnViewSpecs.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnViewSpecs.Name = "btnViewSpecs"
        Me.btnViewSpecs.Size = New System.Drawing.Size(100, 33)
        Me.btnViewSpecs.Text = "View Specs"
        Me.btnViewSpecs.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnViewSpecs.Visible = False
        '
        'ToolStripSeparator24
        '
        Me.ToolStripSeparator24.Name = "ToolStripSeparator24"
        Me.ToolStripSeparator24.Size = New System.Drawing.Size(6, 25)
        '
        'ServiceToolStrip
        '
        Me.ServiceToolStrip.Dock = System.Windows.Forms.DockStyle.None
        Me.ServiceToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnStart, Me.ToolStripSeparator17, Me.btnNewCal, Me.ToolStripSeparator2, Me.btnOpenCal, Me.ToolStripSeparator4, Me.btnClose, Me.ToolStripSeparator9, Me.btnFinish, Me.ToolStripSeparator7, Me.btnViewReport})
        Me.ServiceToolStrip.Location = New System.Drawing.Point(3, 0)
        Me.ServiceToolStrip.Name = "ServiceToolStrip"
        Me.ServiceToolStrip.Size = New System.Drawing.Size(430, 36)
        Me.ServiceToolStrip.TabIndex = 6
        Me.ServiceToolStrip.Text = "ToolStrip1"
        '
        'btnStart
        '
        Me.btnStart.AutoSize = False
        Me.btnStart.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnStart.Image = CType(resources.GetObject("btnStart.Image"), System.Drawing.Image)
        Me.btnStart.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(100, 33)
        Me.btnStart.Text = "Start Session"
        Me.btnStart.ToolTipText = "Start a verification session"
        '
        'ToolStripSeparator17
        '
        Me.ToolStripSeparator17.Name = "ToolStripSeparator17"
        Me.ToolStripSeparator17.Size = New System.Drawing.Size(6, 36)
        '
        'btnNewCal
        '
        Me.btnNewCal.AutoSize = False
        Me.btnNewCal.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnNewCal.Name = "btnNewCal"
        Me.btnNewCal.Size = New System.Drawing.Size(100, 33)
        Me.btnNewCal.Text = "New Cal"
        Me.btnNewCal.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnNewCal.ToolTipText = "Add Device Under Test (DUT)"
        Me.btnNewCal.Visible = False
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 36)
        Me.ToolStripSeparator2.Visible = False
        '
        'btnOpenCal
        '
        Me.btnOpenCal.AutoSize = False
        Me.btnOpenCal.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnOpenCal.Name = "btnOpenCal"
        Me.btnOpenCal.Size = New System.Drawing.Size(100, 33)
        Me.btnOpenCal.Text = "Open Cal"
        Me.btnOpenCal.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnOpenCal.ToolTipText = "Remove Device Under Test (DUT) on the active tab"
        Me.btnOpenCal.Visible = False
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 36)
        Me.ToolStripSeparator4.Visible = False
        '
        'btnClose
        '
        Me.btnClose.AutoSize = False
        Me.btnClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(100, 33)
        Me.btnClose.Text = "Close Session"
        Me.btnClose.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnClose.ToolTipText = "Temporarily close the verification session"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(6, 36)
        '
        'btnFinish
        '
        Me.btnFinish.AutoSize = False
        Me.btnFinish.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnFinish.Image = CType(resources.GetObject("btnFinish.Image"), System.Drawing.Image)
        Me.btnFinish.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnFinish.Name = "btnFinish"
        Me.btnFinish.Size = New System.Drawing.Size(100, 33)
        Me.btnFinish.Text = "Finish Session"
        Me.btnFinish.ToolTipText = "Permanently close the verification session"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 36)
        '
        'btnViewReport
        '
        Me.btnViewReport.AutoSize = False
        Me.btnViewReport.Image = CType(resources.GetObject("btnViewReport.Image"), System.Drawing.Image)
        Me.btnViewReport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnViewReport.Name = "btnViewReport"
        Me.btnViewReport.Size = New System.Drawing.Size(100, 33)
        Me.btnViewReport.Text = "View Data/Report"
        Me.btnViewReport.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TestControlToolStrip
        '
        Me.TestControlToolStrip.Dock = System.Windows.Forms.DockStyle.None
        Me.TestControlToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnRunTest, Me.ToolStripSeparator1, Me.btnAbortTest})
        Me.TestControlToolStrip.Location = New System.Drawing.Point(3, 36)
        Me.TestControlToolStrip.Name = "TestControlToolStrip"
        Me.TestControlToolStrip.Size = New System.Drawing.Size(182, 36)
        Me.TestControlToolStrip.TabIndex = 3
        '
        'btnRunTest
        '
        Me.btnRunTest.AutoSize = False
        Me.btnRunTest.Enabled = False
        Me.btnRunTest.Image = CType(resources.GetObject("btnRunTest.Image"), System.Drawing.Image)
        Me.btnRunTest.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnRunTest.Name = "btnRunTest"
        Me.btnRunTest.Size = New System.Drawing.Size(82, 33)
        Me.btnRunTest.Text = "Run Test"
        Me.btnRunTest.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 36)
        '
        'btnAbortTest
        '
        Me.btnAbortTest.AutoSize = False
        Me.btnAbortTest.Enabled = False
        Me.btnAbortTest.Image = CType(resources.GetObject("btnAbortTest.Image"), System.Drawing.Image)
        Me.btnAbortTest.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnAbortTest.Name = "btnAbortTest"
        Me.btnAbortTest.Size = New System.Drawing.Size(82, 33)
        Me.btnAbortTest.Text = "Abort Test"
        Me.btnAbortTest.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'CalibrationControlToolStrip
        '
        Me.CalibrationControlToolStrip.Dock = System.Windows.Forms.DockStyle.None
        Me.CalibrationControlToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel5, Me.txtCalStep, Me.ToolStripSeparator6, Me.btnPrevCalStep, Me.ToolStripSeparator10, Me.btnNextCalStep, Me.ToolStripSeparator11, Me.btnAbortCal, Me.ToolStripSeparator12, Me.btnEditCalInfo, Me.ToolStripSeparator13, Me.btnToolMode, Me.ToolStripSeparator18, Me.btnVerifMode})
        Me.CalibrationControlToolStrip.Location = New System.Drawing.Point(3, 72)
        Me.CalibrationControlToolStrip.Name = "CalibrationControlToolStrip"
        Me.CalibrationControlToolStrip.Size = New System.Drawing.Size(111, 25)
        Me.CalibrationControlToolStrip.TabIndex = 4
        Me.CalibrationControlToolStrip.Visible = False
        '
        'ToolStripLabel5
        '
        Me.ToolStripLabel5.Name = "ToolStripLabel5"
        Me.ToolStripLabel5.Size = New System.Drawing.Size(97, 33)
        Me.ToolStripLabel5.Text = "Calibration Step: "
        Me.ToolStripLabel5.Visible = False
        '
        'txtCalStep
        '
        Me.txtCalStep.BackColor = System.Drawing.Color.White
        Me.txtCalStep.Enabled = False
        Me.txtCalStep.Name = "txtCalStep"
        Me.txtCalStep.ReadOnly = True
        Me.txtCalStep.Size = New System.Drawing.Size(120, 36)
        Me.txtCalStep.Visible = False
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Margin = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 36)
        Me.ToolStripSeparator6.Visible = False
        '
        'btnPrevCalStep
        '
        Me.btnPrevCalStep.AutoSize = False
        Me.btnPrevCalStep.Enabled = False
        Me.btnPrevCalStep.Image = CType(resources.GetObject("btnPrevCalStep.Image"), System.Drawing.Image)
        Me.btnPrevCalStep.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnPrevCalStep.Name = "btnPrevCalStep"
        Me.btnPrevCalStep.Size = New System.Drawing.Size(94, 33)
        Me.btnPrevCalStep.Text = "Previous Cal Step"
        Me.btnPrevCalStep.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnPrevCalStep.Visible = False
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Margin = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(6, 36)
        Me.ToolStripSeparator10.Visible = False
        '
        'btnNextCalStep
        '
        Me.btnNextCalStep.AutoSize = False
        Me.btnNextCalStep.Enabled = False
        Me.btnNextCalStep.Image = CType(resources.GetObject("btnNextCalStep.Image"), System.Drawing.Image)
        Me.btnNextCalStep.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnNextCalStep.Name = "btnNextCalStep"
        Me.btnNextCalStep.Size = New System.Drawing.Size(82, 33)
        Me.btnNextCalStep.Text = "Next Cal Step"
        Me.btnNextCalStep.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnNextCalStep.Visible = False
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(6, 36)
        Me.ToolStripSeparator11.Visible = False
        '
        'btnAbortCal
        '
        Me.btnAbortCal.AutoSize = False
        Me.btnAbortCal.Enabled = False
        Me.btnAbortCal.Image = CType(resources.GetObject("btnAbortCal.Image"), System.Drawing.Image)
        Me.btnAbortCal.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnAbortCal.Name = "btnAbortCal"
        Me.btnAbortCal.Size = New System.Drawing.Size(82, 33)
        Me.btnAbortCal.Text = "Abort Cal"
        Me.btnAbortCal.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnAbortCal.Visible = False
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(6, 36)
        Me.ToolStripSeparator12.Visible = False
        '
        'btnEditCalInfo
        '
        Me.btnEditCalInfo.AutoSize = False
        Me.btnEditCalInfo.Enabled = False
        Me.btnEditCalInfo.Image = CType(resources.GetObject("btnEditCalInfo.Image"), System.Drawing.Image)
        Me.btnEditCalInfo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnEditCalInfo.Name = "btnEditCalInfo"
        Me.btnEditCalInfo.Size = New System.Drawing.Size(82, 33)
        Me.btnEditCalInfo.Text = "Edit Cal Info"
        Me.btnEditCalInfo.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnEditCalInfo.Visible = False
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(6, 36)
        Me.ToolStripSeparator13.Visible = False
        '
        'btnToolMode
        '
        Me.btnToolMode.AutoSize = False
        Me.btnToolMode.Enabled = False
        Me.btnToolMode.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnToolMode.Name = "btnToolMode"
        Me.btnToolMode.Size = New System.Drawing.Size(82, 33)
        Me.btnToolMode.Text = "Tool Mode"
        Me.btnToolMode.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnToolMode.Visible = False
        '
        'ToolStripSeparator18
        '
        Me.ToolStripSeparator18.Name = "ToolStripSeparator18"
        Me.ToolStripSeparator18.Size = New System.Drawing.Size(6, 36)
        Me.ToolStripSeparator18.Visible = False
        '
        'btnVerifMode
        '
        Me.btnVerifMode.AutoSize = False
        Me.btnVerifMode.Enabled = False
        Me.btnVerifMode.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnVerifMode.Name = "btnVerifMode"
        Me.btnVerifMode.Size = New System.Drawing.Size(100, 33)
        Me.btnVerifMode.Text = "Verification Mode"
        Me.btnVerifMode.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnVerifMode.Visible = False
        '
        'DeviceStatus1
        '
        Me.DeviceStatus1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DeviceStatus1.InterfaceAddress = Nothing
        Me.DeviceStatus1.InterfaceType = Nothing
        Me.DeviceStatus1.Location = New System.Drawing.Point(2, 2)
        Me.DeviceStatus1.ModelNumber = Nothing
        Me.DeviceStatus1.Name = DEFAULT_DEVSTATUS_NAME
        Me.DeviceStatus1.SerialNumber = Nothing
        Me.DeviceStatus1.Size = New System.Drawing.Size(1013, 430)
        Me.DeviceStatus1.TabIndex = 0
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1045, 681)
        Me.Controls.Add(Me.TopToolStripContainer)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.MenuStrip)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip
        Me.MinimumSize = New System.Drawing.Size(900, 550)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Rendalor Test Executive"
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.MainToolStrip.ResumeLayout(False)
        Me.MainToolStrip.PerformLayout()
        Me.tabDevices.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabControlMain.ResumeLayout(False)
        Me.TabPageTestStatus.ResumeLayout(False)
        Me.TabPageTestHistory.ResumeLayout(False)
        Me.TestHistorySplitContainer.Panel1.ResumeLayout(False)
        Me.TestHistorySplitContainer.Panel1.PerformLayout()
        Me.TestHistorySplitContainer.Panel2.ResumeLayout(False)
        CType(Me.TestHistorySplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TestHistorySplitContainer.ResumeLayout(False)
        Me.ToolStripFilter.ResumeLayout(False)
        Me.ToolStripFilter.PerformLayout()
        CType(Me.DataGridViewHistory, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TopToolStripContainer.ContentPanel.ResumeLayout(False)
        Me.TopToolStripContainer.TopToolStripPanel.ResumeLayout(False)
        Me.TopToolStripContainer.TopToolStripPanel.PerformLayout()
        Me.TopToolStripContainer.ResumeLayout(False)
        Me.TopToolStripContainer.PerformLayout()
        Me.ProductionToolStrip.ResumeLayout(False)
        Me.ProductionToolStrip.PerformLayout()
        Me.ServiceToolStrip.ResumeLayout(False)
        Me.ServiceToolStrip.PerformLayout()
        Me.TestControlToolStrip.ResumeLayout(False)
        Me.TestControlToolStrip.PerformLayout()
        Me.CalibrationControlToolStrip.ResumeLayout(False)
        Me.CalibrationControlToolStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
