Imports System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfigAppSettings
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.TabControl = New System.Windows.Forms.TabControl
        Me.Database = New System.Windows.Forms.TabPage
        Me.btnTestConn = New System.Windows.Forms.Button
        Me.btnBrowse = New System.Windows.Forms.Button
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtFilename = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtDatabase = New System.Windows.Forms.TextBox
        Me.rdoLocalMDB = New System.Windows.Forms.RadioButton
        Me.rdoNetworkMDB = New System.Windows.Forms.RadioButton
        Me.txtServer = New System.Windows.Forms.TextBox
        Me.rdoSQL = New System.Windows.Forms.RadioButton
        Me.Flags = New System.Windows.Forms.TabPage
        Me.Label15 = New System.Windows.Forms.Label
        Me.chkBusyLightAudioOn = New System.Windows.Forms.CheckBox
        Me.chkMETrack = New System.Windows.Forms.CheckBox
        Me.chkContinueOnFailure = New System.Windows.Forms.CheckBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.chkAssetTracking = New System.Windows.Forms.CheckBox
        Me.chkDebugMode = New System.Windows.Forms.CheckBox
        Me.chkLiveMon = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Directories = New System.Windows.Forms.TabPage
        Me.txtRptTemplate = New System.Windows.Forms.TextBox
        Me.lblFWInfo = New System.Windows.Forms.Label
        Me.txtFWInfo = New System.Windows.Forms.TextBox
        Me.txtAllAssets = New System.Windows.Forms.TextBox
        Me.lblAllAssets = New System.Windows.Forms.Label
        Me.txtTestLib = New System.Windows.Forms.TextBox
        Me.lblReport = New System.Windows.Forms.Label
        Me.lblTestLib = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Miscellaneous = New System.Windows.Forms.TabPage
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.txtAppModes = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtCommInterface = New System.Windows.Forms.TextBox
        Me.txtGlobal = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel1.SuspendLayout()
        Me.TabControl.SuspendLayout()
        Me.Database.SuspendLayout()
        Me.Flags.SuspendLayout()
        Me.Directories.SuspendLayout()
        Me.Miscellaneous.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(247, 15)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(67, 23)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "&OK"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(318, 15)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(67, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "&Cancel"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.TabControl)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(10)
        Me.Panel1.Size = New System.Drawing.Size(395, 334)
        Me.Panel1.TabIndex = 1
        '
        'TabControl
        '
        Me.TabControl.Controls.Add(Me.Database)
        Me.TabControl.Controls.Add(Me.Flags)
        Me.TabControl.Controls.Add(Me.Directories)
        Me.TabControl.Controls.Add(Me.Miscellaneous)
        Me.TabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl.Location = New System.Drawing.Point(10, 10)
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SelectedIndex = 0
        Me.TabControl.Size = New System.Drawing.Size(375, 314)
        Me.TabControl.TabIndex = 14
        '
        'Database
        '
        Me.Database.Controls.Add(Me.btnTestConn)
        Me.Database.Controls.Add(Me.btnBrowse)
        Me.Database.Controls.Add(Me.Label7)
        Me.Database.Controls.Add(Me.txtFilename)
        Me.Database.Controls.Add(Me.Label6)
        Me.Database.Controls.Add(Me.Label5)
        Me.Database.Controls.Add(Me.txtDatabase)
        Me.Database.Controls.Add(Me.rdoLocalMDB)
        Me.Database.Controls.Add(Me.rdoNetworkMDB)
        Me.Database.Controls.Add(Me.txtServer)
        Me.Database.Controls.Add(Me.rdoSQL)
        Me.Database.Location = New System.Drawing.Point(4, 22)
        Me.Database.Name = "Database"
        Me.Database.Size = New System.Drawing.Size(367, 288)
        Me.Database.TabIndex = 3
        Me.Database.Text = "Database"
        Me.Database.UseVisualStyleBackColor = True
        '
        'btnTestConn
        '
        Me.btnTestConn.Location = New System.Drawing.Point(217, 25)
        Me.btnTestConn.Name = "btnTestConn"
        Me.btnTestConn.Size = New System.Drawing.Size(115, 23)
        Me.btnTestConn.TabIndex = 10
        Me.btnTestConn.Text = "Test Connectivity"
        Me.btnTestConn.UseVisualStyleBackColor = True
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(257, 159)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(75, 23)
        Me.btnBrowse.TabIndex = 9
        Me.btnBrowse.Text = "Browse..."
        Me.btnBrowse.UseVisualStyleBackColor = True
        Me.btnBrowse.Visible = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(21, 164)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(54, 13)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "File Name"
        Me.Label7.Visible = False
        '
        'txtFilename
        '
        Me.txtFilename.Location = New System.Drawing.Point(21, 180)
        Me.txtFilename.Name = "txtFilename"
        Me.txtFilename.ReadOnly = True
        Me.txtFilename.Size = New System.Drawing.Size(311, 20)
        Me.txtFilename.TabIndex = 7
        Me.txtFilename.Visible = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(180, 110)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(84, 13)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "Database Name"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(21, 110)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(69, 13)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Server Name"
        '
        'txtDatabase
        '
        Me.txtDatabase.Location = New System.Drawing.Point(183, 126)
        Me.txtDatabase.Name = "txtDatabase"
        Me.txtDatabase.Size = New System.Drawing.Size(149, 20)
        Me.txtDatabase.TabIndex = 4
        '
        'rdoLocalMDB
        '
        Me.rdoLocalMDB.AutoSize = True
        Me.rdoLocalMDB.Location = New System.Drawing.Point(24, 71)
        Me.rdoLocalMDB.Name = "rdoLocalMDB"
        Me.rdoLocalMDB.Size = New System.Drawing.Size(211, 17)
        Me.rdoLocalMDB.TabIndex = 3
        Me.rdoLocalMDB.Text = "Local MS Access (No backup required)"
        Me.rdoLocalMDB.UseVisualStyleBackColor = True
        '
        'rdoNetworkMDB
        '
        Me.rdoNetworkMDB.AutoSize = True
        Me.rdoNetworkMDB.Location = New System.Drawing.Point(24, 48)
        Me.rdoNetworkMDB.Name = "rdoNetworkMDB"
        Me.rdoNetworkMDB.Size = New System.Drawing.Size(122, 17)
        Me.rdoNetworkMDB.TabIndex = 2
        Me.rdoNetworkMDB.Text = "Network MS Access"
        Me.rdoNetworkMDB.UseVisualStyleBackColor = True
        '
        'txtServer
        '
        Me.txtServer.Location = New System.Drawing.Point(21, 126)
        Me.txtServer.Name = "txtServer"
        Me.txtServer.Size = New System.Drawing.Size(149, 20)
        Me.txtServer.TabIndex = 1
        '
        'rdoSQL
        '
        Me.rdoSQL.AutoSize = True
        Me.rdoSQL.Checked = True
        Me.rdoSQL.Location = New System.Drawing.Point(24, 25)
        Me.rdoSQL.Name = "rdoSQL"
        Me.rdoSQL.Size = New System.Drawing.Size(80, 17)
        Me.rdoSQL.TabIndex = 0
        Me.rdoSQL.TabStop = True
        Me.rdoSQL.Text = "SQL Server"
        Me.rdoSQL.UseVisualStyleBackColor = True
        '
        'Flags
        '
        Me.Flags.Controls.Add(Me.Label15)
        Me.Flags.Controls.Add(Me.chkBusyLightAudioOn)
        Me.Flags.Controls.Add(Me.chkMETrack)
        Me.Flags.Controls.Add(Me.chkContinueOnFailure)
        Me.Flags.Controls.Add(Me.Label12)
        Me.Flags.Controls.Add(Me.chkAssetTracking)
        Me.Flags.Controls.Add(Me.chkDebugMode)
        Me.Flags.Controls.Add(Me.chkLiveMon)
        Me.Flags.Controls.Add(Me.Label2)
        Me.Flags.Controls.Add(Me.Label1)
        Me.Flags.Controls.Add(Me.Label4)
        Me.Flags.Location = New System.Drawing.Point(4, 22)
        Me.Flags.Name = "Flags"
        Me.Flags.Padding = New System.Windows.Forms.Padding(3)
        Me.Flags.Size = New System.Drawing.Size(367, 288)
        Me.Flags.TabIndex = 1
        Me.Flags.Text = "Flags"
        Me.Flags.UseVisualStyleBackColor = True
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(40, 246)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(147, 13)
        Me.Label15.TabIndex = 21
        Me.Label15.Text = "Turn on BusyLight Audio Alert"
        Me.Label15.Visible = False
        '
        'chkBusyLightAudioOn
        '
        Me.chkBusyLightAudioOn.AutoSize = True
        Me.chkBusyLightAudioOn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkBusyLightAudioOn.Location = New System.Drawing.Point(19, 226)
        Me.chkBusyLightAudioOn.Name = "chkBusyLightAudioOn"
        Me.chkBusyLightAudioOn.Size = New System.Drawing.Size(137, 17)
        Me.chkBusyLightAudioOn.TabIndex = 20
        Me.chkBusyLightAudioOn.Text = "BusyLight Audio On"
        Me.chkBusyLightAudioOn.UseVisualStyleBackColor = True
        Me.chkBusyLightAudioOn.Visible = False
        '
        'chkMETrack
        '
        Me.chkMETrack.AutoSize = True
        Me.chkMETrack.Location = New System.Drawing.Point(173, 18)
        Me.chkMETrack.Name = "chkMETrack"
        Me.chkMETrack.Size = New System.Drawing.Size(142, 17)
        Me.chkMETrack.TabIndex = 19
        Me.chkMETrack.Text = "Use MetTeam Database"
        Me.chkMETrack.UseVisualStyleBackColor = True
        '
        'chkContinueOnFailure
        '
        Me.chkContinueOnFailure.AutoSize = True
        Me.chkContinueOnFailure.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkContinueOnFailure.Location = New System.Drawing.Point(19, 174)
        Me.chkContinueOnFailure.Name = "chkContinueOnFailure"
        Me.chkContinueOnFailure.Size = New System.Drawing.Size(136, 17)
        Me.chkContinueOnFailure.TabIndex = 17
        Me.chkContinueOnFailure.Text = "Continue on Failure"
        Me.chkContinueOnFailure.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(36, 194)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(260, 13)
        Me.Label12.TabIndex = 18
        Me.Label12.Text = "Allows testing session to continue when failure occurs"
        '
        'chkAssetTracking
        '
        Me.chkAssetTracking.AutoSize = True
        Me.chkAssetTracking.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAssetTracking.Location = New System.Drawing.Point(19, 18)
        Me.chkAssetTracking.Name = "chkAssetTracking"
        Me.chkAssetTracking.Size = New System.Drawing.Size(111, 17)
        Me.chkAssetTracking.TabIndex = 11
        Me.chkAssetTracking.Text = "Asset Tracking"
        Me.chkAssetTracking.UseVisualStyleBackColor = True
        '
        'chkDebugMode
        '
        Me.chkDebugMode.AutoSize = True
        Me.chkDebugMode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDebugMode.Location = New System.Drawing.Point(19, 122)
        Me.chkDebugMode.Name = "chkDebugMode"
        Me.chkDebugMode.Size = New System.Drawing.Size(139, 17)
        Me.chkDebugMode.TabIndex = 13
        Me.chkDebugMode.Text = "Run in Debug Mode"
        Me.chkDebugMode.UseVisualStyleBackColor = True
        '
        'chkLiveMon
        '
        Me.chkLiveMon.AutoSize = True
        Me.chkLiveMon.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkLiveMon.Location = New System.Drawing.Point(19, 70)
        Me.chkLiveMon.Name = "chkLiveMon"
        Me.chkLiveMon.Size = New System.Drawing.Size(113, 17)
        Me.chkLiveMon.TabIndex = 12
        Me.chkLiveMon.Text = "Live Monitoring"
        Me.chkLiveMon.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(36, 38)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(238, 13)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "Records asset(s) used in each test for traceability"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(36, 90)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(220, 13)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "Alerts support group of station/product trends"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(36, 142)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(313, 13)
        Me.Label4.TabIndex = 16
        Me.Label4.Text = "Displays additional debug messages for troubleshooting purposes"
        '
        'Directories
        '
        Me.Directories.Controls.Add(Me.txtRptTemplate)
        Me.Directories.Controls.Add(Me.lblFWInfo)
        Me.Directories.Controls.Add(Me.txtFWInfo)
        Me.Directories.Controls.Add(Me.txtAllAssets)
        Me.Directories.Controls.Add(Me.lblAllAssets)
        Me.Directories.Controls.Add(Me.txtTestLib)
        Me.Directories.Controls.Add(Me.lblReport)
        Me.Directories.Controls.Add(Me.lblTestLib)
        Me.Directories.Controls.Add(Me.Label3)
        Me.Directories.Location = New System.Drawing.Point(4, 22)
        Me.Directories.Name = "Directories"
        Me.Directories.Padding = New System.Windows.Forms.Padding(3)
        Me.Directories.Size = New System.Drawing.Size(367, 288)
        Me.Directories.TabIndex = 2
        Me.Directories.Text = "Directories"
        Me.Directories.UseVisualStyleBackColor = True
        '
        'txtRptTemplate
        '
        Me.txtRptTemplate.Location = New System.Drawing.Point(86, 125)
        Me.txtRptTemplate.Name = "txtRptTemplate"
        Me.txtRptTemplate.ReadOnly = True
        Me.txtRptTemplate.Size = New System.Drawing.Size(261, 20)
        Me.txtRptTemplate.TabIndex = 12
        '
        'lblFWInfo
        '
        Me.lblFWInfo.AutoSize = True
        Me.lblFWInfo.Location = New System.Drawing.Point(6, 102)
        Me.lblFWInfo.Name = "lblFWInfo"
        Me.lblFWInfo.Size = New System.Drawing.Size(48, 13)
        Me.lblFWInfo.TabIndex = 5
        Me.lblFWInfo.Text = "FW Info:"
        '
        'txtFWInfo
        '
        Me.txtFWInfo.Location = New System.Drawing.Point(86, 99)
        Me.txtFWInfo.Name = "txtFWInfo"
        Me.txtFWInfo.ReadOnly = True
        Me.txtFWInfo.Size = New System.Drawing.Size(261, 20)
        Me.txtFWInfo.TabIndex = 10
        '
        'txtAllAssets
        '
        Me.txtAllAssets.Location = New System.Drawing.Point(86, 73)
        Me.txtAllAssets.Name = "txtAllAssets"
        Me.txtAllAssets.ReadOnly = True
        Me.txtAllAssets.Size = New System.Drawing.Size(261, 20)
        Me.txtAllAssets.TabIndex = 9
        '
        'lblAllAssets
        '
        Me.lblAllAssets.AutoSize = True
        Me.lblAllAssets.Location = New System.Drawing.Point(6, 76)
        Me.lblAllAssets.Name = "lblAllAssets"
        Me.lblAllAssets.Size = New System.Drawing.Size(55, 13)
        Me.lblAllAssets.TabIndex = 4
        Me.lblAllAssets.Text = "All Assets:"
        '
        'txtTestLib
        '
        Me.txtTestLib.Location = New System.Drawing.Point(86, 47)
        Me.txtTestLib.Name = "txtTestLib"
        Me.txtTestLib.ReadOnly = True
        Me.txtTestLib.Size = New System.Drawing.Size(261, 20)
        Me.txtTestLib.TabIndex = 8
        '
        'lblReport
        '
        Me.lblReport.AutoSize = True
        Me.lblReport.Location = New System.Drawing.Point(6, 128)
        Me.lblReport.Name = "lblReport"
        Me.lblReport.Size = New System.Drawing.Size(74, 13)
        Me.lblReport.TabIndex = 7
        Me.lblReport.Text = "Rpt Template:"
        '
        'lblTestLib
        '
        Me.lblTestLib.AutoSize = True
        Me.lblTestLib.Location = New System.Drawing.Point(6, 50)
        Me.lblTestLib.Name = "lblTestLib"
        Me.lblTestLib.Size = New System.Drawing.Size(65, 13)
        Me.lblTestLib.TabIndex = 3
        Me.lblTestLib.Text = "Test Library:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(83, 31)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(200, 13)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "Double-click text box to change directory"
        '
        'Miscellaneous
        '
        Me.Miscellaneous.Controls.Add(Me.Label14)
        Me.Miscellaneous.Controls.Add(Me.Label13)
        Me.Miscellaneous.Controls.Add(Me.txtAppModes)
        Me.Miscellaneous.Controls.Add(Me.Label9)
        Me.Miscellaneous.Controls.Add(Me.txtCommInterface)
        Me.Miscellaneous.Controls.Add(Me.txtGlobal)
        Me.Miscellaneous.Controls.Add(Me.Label8)
        Me.Miscellaneous.Controls.Add(Me.Label10)
        Me.Miscellaneous.Controls.Add(Me.Label11)
        Me.Miscellaneous.Location = New System.Drawing.Point(4, 22)
        Me.Miscellaneous.Name = "Miscellaneous"
        Me.Miscellaneous.Size = New System.Drawing.Size(367, 288)
        Me.Miscellaneous.TabIndex = 4
        Me.Miscellaneous.Text = "Miscellaneous"
        Me.Miscellaneous.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(71, 191)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(118, 13)
        Me.Label14.TabIndex = 19
        Me.Label14.Text = "Valid application modes"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(4, 171)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(64, 13)
        Me.Label13.TabIndex = 18
        Me.Label13.Text = "App Modes:"
        '
        'txtAppModes
        '
        Me.txtAppModes.Location = New System.Drawing.Point(74, 168)
        Me.txtAppModes.Name = "txtAppModes"
        Me.txtAppModes.Size = New System.Drawing.Size(150, 20)
        Me.txtAppModes.TabIndex = 17
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(4, 106)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(57, 13)
        Me.Label9.TabIndex = 12
        Me.Label9.Text = "Interfaces:"
        '
        'txtCommInterface
        '
        Me.txtCommInterface.Location = New System.Drawing.Point(74, 103)
        Me.txtCommInterface.Name = "txtCommInterface"
        Me.txtCommInterface.Size = New System.Drawing.Size(150, 20)
        Me.txtCommInterface.TabIndex = 11
        '
        'txtGlobal
        '
        Me.txtGlobal.Location = New System.Drawing.Point(74, 37)
        Me.txtGlobal.Name = "txtGlobal"
        Me.txtGlobal.ReadOnly = True
        Me.txtGlobal.Size = New System.Drawing.Size(279, 20)
        Me.txtGlobal.TabIndex = 10
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(4, 40)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(65, 13)
        Me.Label8.TabIndex = 9
        Me.Label8.Text = "Global XML:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(71, 126)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(140, 13)
        Me.Label10.TabIndex = 15
        Me.Label10.Text = "Valid interfaces with product"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(71, 60)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(109, 13)
        Me.Label11.TabIndex = 16
        Me.Label11.Text = "Link to global settings"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.btnCancel)
        Me.Panel2.Controls.Add(Me.btnOK)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 334)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(395, 50)
        Me.Panel2.TabIndex = 2
        '
        'frmConfigAppSettings
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(395, 384)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConfigAppSettings"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Application Settings"
        Me.Panel1.ResumeLayout(False)
        Me.TabControl.ResumeLayout(False)
        Me.Database.ResumeLayout(False)
        Me.Database.PerformLayout()
        Me.Flags.ResumeLayout(False)
        Me.Flags.PerformLayout()
        Me.Directories.ResumeLayout(False)
        Me.Directories.PerformLayout()
        Me.Miscellaneous.ResumeLayout(False)
        Me.Miscellaneous.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Panel2 As Panel
    Friend WithEvents txtRptTemplate As TextBox
    Friend WithEvents txtFWInfo As TextBox
    Friend WithEvents txtAllAssets As TextBox
    Friend WithEvents txtTestLib As TextBox
    Friend WithEvents lblTestLib As Label
    Friend WithEvents lblReport As Label
    Friend WithEvents lblAllAssets As Label
    Friend WithEvents lblFWInfo As Label
    Friend WithEvents chkLiveMon As CheckBox
    Friend WithEvents chkAssetTracking As CheckBox
    Friend WithEvents chkDebugMode As CheckBox
    Friend WithEvents TabControl As TabControl
    Friend WithEvents Flags As TabPage
    Friend WithEvents Directories As TabPage
    Friend WithEvents Database As TabPage
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents rdoLocalMDB As RadioButton
    Friend WithEvents rdoNetworkMDB As RadioButton
    Friend WithEvents txtServer As TextBox
    Friend WithEvents rdoSQL As RadioButton
    Friend WithEvents Label6 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents txtDatabase As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents txtFilename As TextBox
    Friend WithEvents Miscellaneous As TabPage
    Friend WithEvents Label9 As Label
    Friend WithEvents txtCommInterface As TextBox
    Friend WithEvents txtGlobal As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents btnBrowse As Button
    Friend WithEvents chkContinueOnFailure As CheckBox
    Friend WithEvents Label12 As Label
    Friend WithEvents chkMETrack As CheckBox
    Friend WithEvents Label14 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents txtAppModes As TextBox
    Friend WithEvents btnTestConn As Button
    Friend WithEvents Label15 As Label
    Friend WithEvents chkBusyLightAudioOn As CheckBox
End Class
