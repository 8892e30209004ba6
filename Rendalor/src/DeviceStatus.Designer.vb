<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DeviceStatus
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container()
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DeviceStatus))
        Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Title1 As System.Windows.Forms.DataVisualization.Charting.Title = New System.Windows.Forms.DataVisualization.Charting.Title()
        Me.rtbActivityLog = New System.Windows.Forms.RichTextBox()
        Me.tvTestStatus = New Rendalor.Forms.TreeView()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.lblInterfaceType = New System.Windows.Forms.Label()
        Me.lblModelSerialNumber = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ProgressBar = New System.Windows.Forms.ProgressBar()
        Me.SplitContainerMain = New System.Windows.Forms.SplitContainer()
        Me.SplitContainerDUTInfo = New System.Windows.Forms.SplitContainer()
        Me.SplitContainerTestInformation = New System.Windows.Forms.SplitContainer()
        Me.SplitContainerActivityLog = New System.Windows.Forms.SplitContainer()
        Me.PanelActivityLog = New System.Windows.Forms.Panel()
        Me.btnActivityLog = New System.Windows.Forms.Button()
        Me.SplitContainerTestResult = New System.Windows.Forms.SplitContainer()
        Me.lvRawData = New System.Windows.Forms.ListView()
        Me.RawDataX = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.RawDataY = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.SplitContainerChart = New System.Windows.Forms.SplitContainer()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.btnSave = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnPrint = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnAutoScale = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnZoom = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnMarker = New System.Windows.Forms.ToolStripSplitButton()
        Me.MarkerToPeakToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MarkerToValleyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.chartResult = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AutoScaleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.SetScaleXAxisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MinimumStartToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MaximumStopToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetScaleYAxisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MaximumTopToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MinimumBottomToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PanelTestResult = New System.Windows.Forms.Panel()
        Me.btnTestResult = New System.Windows.Forms.Button()
        CType(Me.SplitContainerMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerMain.Panel1.SuspendLayout()
        Me.SplitContainerMain.Panel2.SuspendLayout()
        Me.SplitContainerMain.SuspendLayout()
        CType(Me.SplitContainerDUTInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerDUTInfo.Panel1.SuspendLayout()
        Me.SplitContainerDUTInfo.Panel2.SuspendLayout()
        Me.SplitContainerDUTInfo.SuspendLayout()
        CType(Me.SplitContainerTestInformation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerTestInformation.Panel1.SuspendLayout()
        Me.SplitContainerTestInformation.Panel2.SuspendLayout()
        Me.SplitContainerTestInformation.SuspendLayout()
        CType(Me.SplitContainerActivityLog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerActivityLog.Panel1.SuspendLayout()
        Me.SplitContainerActivityLog.Panel2.SuspendLayout()
        Me.SplitContainerActivityLog.SuspendLayout()
        Me.PanelActivityLog.SuspendLayout()
        CType(Me.SplitContainerTestResult, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerTestResult.Panel1.SuspendLayout()
        Me.SplitContainerTestResult.Panel2.SuspendLayout()
        Me.SplitContainerTestResult.SuspendLayout()
        CType(Me.SplitContainerChart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerChart.Panel1.SuspendLayout()
        Me.SplitContainerChart.Panel2.SuspendLayout()
        Me.SplitContainerChart.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.chartResult, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.PanelTestResult.SuspendLayout()
        Me.SuspendLayout()
        '
        'rtbActivityLog
        '
        Me.rtbActivityLog.BackColor = System.Drawing.SystemColors.Window
        Me.rtbActivityLog.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtbActivityLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtbActivityLog.Location = New System.Drawing.Point(0, 0)
        Me.rtbActivityLog.Name = "rtbActivityLog"
        Me.rtbActivityLog.ReadOnly = True
        Me.rtbActivityLog.Size = New System.Drawing.Size(741, 274)
        Me.rtbActivityLog.TabIndex = 12
        Me.rtbActivityLog.Text = ""
        Me.rtbActivityLog.WordWrap = False
        '
        'tvTestStatus
        '
        Me.tvTestStatus.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tvTestStatus.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvTestStatus.ImageIndex = 0
        Me.tvTestStatus.ImageList = Me.ImageList1
        Me.tvTestStatus.Location = New System.Drawing.Point(0, 0)
        Me.tvTestStatus.Name = "tvTestStatus"
        Me.tvTestStatus.SelectedImageIndex = 0
        Me.tvTestStatus.ShowRootLines = False
        Me.tvTestStatus.Size = New System.Drawing.Size(277, 605)
        Me.tvTestStatus.TabIndex = 14
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "More")
        Me.ImageList1.Images.SetKeyName(1, "Pass")
        Me.ImageList1.Images.SetKeyName(2, "Fail")
        Me.ImageList1.Images.SetKeyName(3, "Running")
        Me.ImageList1.Images.SetKeyName(4, "Aborted")
        '
        'lblInterfaceType
        '
        Me.lblInterfaceType.AutoSize = True
        Me.lblInterfaceType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInterfaceType.Location = New System.Drawing.Point(101, 28)
        Me.lblInterfaceType.Name = "lblInterfaceType"
        Me.lblInterfaceType.Size = New System.Drawing.Size(102, 13)
        Me.lblInterfaceType.TabIndex = 5
        Me.lblInterfaceType.Text = "[Interface (Address)]"
        '
        'lblModelSerialNumber
        '
        Me.lblModelSerialNumber.AutoSize = True
        Me.lblModelSerialNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblModelSerialNumber.Location = New System.Drawing.Point(101, 10)
        Me.lblModelSerialNumber.Name = "lblModelSerialNumber"
        Me.lblModelSerialNumber.Size = New System.Drawing.Size(82, 13)
        Me.lblModelSerialNumber.TabIndex = 3
        Me.lblModelSerialNumber.Text = "[Model Number]"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(3, 28)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(62, 13)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Interface:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(3, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(92, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Model Number:"
        '
        'ProgressBar
        '
        Me.ProgressBar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProgressBar.Location = New System.Drawing.Point(0, 0)
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(741, 21)
        Me.ProgressBar.TabIndex = 13
        '
        'SplitContainerMain
        '
        Me.SplitContainerMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerMain.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainerMain.Name = "SplitContainerMain"
        '
        'SplitContainerMain.Panel1
        '
        Me.SplitContainerMain.Panel1.Controls.Add(Me.SplitContainerDUTInfo)
        Me.SplitContainerMain.Panel1MinSize = 200
        '
        'SplitContainerMain.Panel2
        '
        Me.SplitContainerMain.Panel2.Controls.Add(Me.SplitContainerTestInformation)
        Me.SplitContainerMain.Size = New System.Drawing.Size(1028, 661)
        Me.SplitContainerMain.SplitterDistance = 279
        Me.SplitContainerMain.TabIndex = 15
        '
        'SplitContainerDUTInfo
        '
        Me.SplitContainerDUTInfo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainerDUTInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerDUTInfo.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainerDUTInfo.IsSplitterFixed = True
        Me.SplitContainerDUTInfo.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainerDUTInfo.Name = "SplitContainerDUTInfo"
        Me.SplitContainerDUTInfo.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainerDUTInfo.Panel1
        '
        Me.SplitContainerDUTInfo.Panel1.BackColor = System.Drawing.Color.Gainsboro
        Me.SplitContainerDUTInfo.Panel1.Controls.Add(Me.lblInterfaceType)
        Me.SplitContainerDUTInfo.Panel1.Controls.Add(Me.Label5)
        Me.SplitContainerDUTInfo.Panel1.Controls.Add(Me.lblModelSerialNumber)
        Me.SplitContainerDUTInfo.Panel1.Controls.Add(Me.Label1)
        '
        'SplitContainerDUTInfo.Panel2
        '
        Me.SplitContainerDUTInfo.Panel2.Controls.Add(Me.tvTestStatus)
        Me.SplitContainerDUTInfo.Size = New System.Drawing.Size(279, 661)
        Me.SplitContainerDUTInfo.SplitterDistance = 53
        Me.SplitContainerDUTInfo.SplitterWidth = 1
        Me.SplitContainerDUTInfo.TabIndex = 15
        '
        'SplitContainerTestInformation
        '
        Me.SplitContainerTestInformation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerTestInformation.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainerTestInformation.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainerTestInformation.Name = "SplitContainerTestInformation"
        Me.SplitContainerTestInformation.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainerTestInformation.Panel1
        '
        Me.SplitContainerTestInformation.Panel1.Controls.Add(Me.SplitContainerActivityLog)
        Me.SplitContainerTestInformation.Panel1.Controls.Add(Me.PanelActivityLog)
        '
        'SplitContainerTestInformation.Panel2
        '
        Me.SplitContainerTestInformation.Panel2.Controls.Add(Me.SplitContainerTestResult)
        Me.SplitContainerTestInformation.Panel2.Controls.Add(Me.PanelTestResult)
        Me.SplitContainerTestInformation.Size = New System.Drawing.Size(745, 661)
        Me.SplitContainerTestInformation.SplitterDistance = 330
        Me.SplitContainerTestInformation.TabIndex = 0
        '
        'SplitContainerActivityLog
        '
        Me.SplitContainerActivityLog.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainerActivityLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerActivityLog.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainerActivityLog.IsSplitterFixed = True
        Me.SplitContainerActivityLog.Location = New System.Drawing.Point(0, 25)
        Me.SplitContainerActivityLog.Name = "SplitContainerActivityLog"
        Me.SplitContainerActivityLog.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainerActivityLog.Panel1
        '
        Me.SplitContainerActivityLog.Panel1.Controls.Add(Me.rtbActivityLog)
        '
        'SplitContainerActivityLog.Panel2
        '
        Me.SplitContainerActivityLog.Panel2.Controls.Add(Me.ProgressBar)
        Me.SplitContainerActivityLog.Panel2MinSize = 12
        Me.SplitContainerActivityLog.Size = New System.Drawing.Size(745, 305)
        Me.SplitContainerActivityLog.SplitterDistance = 278
        Me.SplitContainerActivityLog.SplitterWidth = 2
        Me.SplitContainerActivityLog.TabIndex = 0
        Me.SplitContainerActivityLog.TabStop = False
        '
        'PanelActivityLog
        '
        Me.PanelActivityLog.Controls.Add(Me.btnActivityLog)
        Me.PanelActivityLog.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelActivityLog.Location = New System.Drawing.Point(0, 0)
        Me.PanelActivityLog.Name = "PanelActivityLog"
        Me.PanelActivityLog.Size = New System.Drawing.Size(745, 25)
        Me.PanelActivityLog.TabIndex = 2
        '
        'btnActivityLog
        '
        Me.btnActivityLog.BackColor = System.Drawing.Color.Gainsboro
        Me.btnActivityLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnActivityLog.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnActivityLog.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnActivityLog.Location = New System.Drawing.Point(0, 0)
        Me.btnActivityLog.Name = "btnActivityLog"
        Me.btnActivityLog.Size = New System.Drawing.Size(745, 25)
        Me.btnActivityLog.TabIndex = 13
        Me.btnActivityLog.Tag = "False"
        Me.btnActivityLog.Text = "Activity Log"
        Me.btnActivityLog.UseVisualStyleBackColor = False
        '
        'SplitContainerTestResult
        '
        Me.SplitContainerTestResult.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainerTestResult.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerTestResult.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainerTestResult.Location = New System.Drawing.Point(0, 25)
        Me.SplitContainerTestResult.Name = "SplitContainerTestResult"
        '
        'SplitContainerTestResult.Panel1
        '
        Me.SplitContainerTestResult.Panel1.Controls.Add(Me.lvRawData)
        '
        'SplitContainerTestResult.Panel2
        '
        Me.SplitContainerTestResult.Panel2.Controls.Add(Me.SplitContainerChart)
        Me.SplitContainerTestResult.Size = New System.Drawing.Size(745, 302)
        Me.SplitContainerTestResult.SplitterDistance = 106
        Me.SplitContainerTestResult.TabIndex = 0
        Me.SplitContainerTestResult.TabStop = False
        '
        'lvRawData
        '
        Me.lvRawData.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvRawData.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.RawDataX, Me.RawDataY})
        Me.lvRawData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvRawData.FullRowSelect = True
        Me.lvRawData.GridLines = True
        Me.lvRawData.Location = New System.Drawing.Point(0, 0)
        Me.lvRawData.MultiSelect = False
        Me.lvRawData.Name = "lvRawData"
        Me.lvRawData.Size = New System.Drawing.Size(102, 298)
        Me.lvRawData.TabIndex = 1
        Me.lvRawData.UseCompatibleStateImageBehavior = False
        Me.lvRawData.View = System.Windows.Forms.View.Details
        '
        'RawDataX
        '
        Me.RawDataX.Text = "X"
        Me.RawDataX.Width = 45
        '
        'RawDataY
        '
        Me.RawDataY.Text = "Y"
        Me.RawDataY.Width = 50
        '
        'SplitContainerChart
        '
        Me.SplitContainerChart.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerChart.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainerChart.IsSplitterFixed = True
        Me.SplitContainerChart.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainerChart.Name = "SplitContainerChart"
        Me.SplitContainerChart.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainerChart.Panel1
        '
        Me.SplitContainerChart.Panel1.Controls.Add(Me.ToolStrip1)
        '
        'SplitContainerChart.Panel2
        '
        Me.SplitContainerChart.Panel2.Controls.Add(Me.chartResult)
        Me.SplitContainerChart.Size = New System.Drawing.Size(631, 298)
        Me.SplitContainerChart.SplitterDistance = 25
        Me.SplitContainerChart.SplitterWidth = 1
        Me.SplitContainerChart.TabIndex = 5
        '
        'ToolStrip1
        '
        Me.ToolStrip1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnSave, Me.ToolStripSeparator6, Me.btnPrint, Me.ToolStripSeparator3, Me.ToolStripSeparator7, Me.btnAutoScale, Me.ToolStripSeparator1, Me.btnZoom, Me.ToolStripSeparator2, Me.btnMarker, Me.ToolStripSeparator4})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(631, 25)
        Me.ToolStrip1.TabIndex = 4
        '
        'btnSave
        '
        Me.btnSave.Image = CType(resources.GetObject("btnSave.Image"), System.Drawing.Image)
        Me.btnSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(51, 22)
        Me.btnSave.Text = "Save"
        Me.btnSave.ToolTipText = "Save chart"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 25)
        '
        'btnPrint
        '
        Me.btnPrint.Image = CType(resources.GetObject("btnPrint.Image"), System.Drawing.Image)
        Me.btnPrint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(52, 22)
        Me.btnPrint.Text = "Print"
        Me.btnPrint.ToolTipText = "Print chart"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Margin = New System.Windows.Forms.Padding(50, 0, 0, 0)
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 25)
        '
        'btnAutoScale
        '
        Me.btnAutoScale.Image = CType(resources.GetObject("btnAutoScale.Image"), System.Drawing.Image)
        Me.btnAutoScale.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnAutoScale.Name = "btnAutoScale"
        Me.btnAutoScale.Size = New System.Drawing.Size(83, 22)
        Me.btnAutoScale.Text = "Auto Scale"
        Me.btnAutoScale.ToolTipText = "Auto Scale chart"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'btnZoom
        '
        Me.btnZoom.CheckOnClick = True
        Me.btnZoom.Image = CType(resources.GetObject("btnZoom.Image"), System.Drawing.Image)
        Me.btnZoom.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnZoom.Name = "btnZoom"
        Me.btnZoom.Size = New System.Drawing.Size(59, 22)
        Me.btnZoom.Text = "Zoom"
        Me.btnZoom.ToolTipText = "Enable zoom cursor"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'btnMarker
        '
        Me.btnMarker.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MarkerToPeakToolStripMenuItem, Me.MarkerToValleyToolStripMenuItem})
        Me.btnMarker.Image = CType(resources.GetObject("btnMarker.Image"), System.Drawing.Image)
        Me.btnMarker.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnMarker.Name = "btnMarker"
        Me.btnMarker.Size = New System.Drawing.Size(76, 22)
        Me.btnMarker.Text = "Marker"
        '
        'MarkerToPeakToolStripMenuItem
        '
        Me.MarkerToPeakToolStripMenuItem.CheckOnClick = True
        Me.MarkerToPeakToolStripMenuItem.Name = "MarkerToPeakToolStripMenuItem"
        Me.MarkerToPeakToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.MarkerToPeakToolStripMenuItem.Text = "Marker to Peak"
        Me.MarkerToPeakToolStripMenuItem.ToolTipText = "Set marker to peak"
        '
        'MarkerToValleyToolStripMenuItem
        '
        Me.MarkerToValleyToolStripMenuItem.CheckOnClick = True
        Me.MarkerToValleyToolStripMenuItem.Name = "MarkerToValleyToolStripMenuItem"
        Me.MarkerToValleyToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.MarkerToValleyToolStripMenuItem.Text = "Marker to Valley"
        Me.MarkerToValleyToolStripMenuItem.ToolTipText = "Set marker to valley"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'chartResult
        '
        Me.chartResult.BackColor = System.Drawing.Color.Gainsboro
        Me.chartResult.BackGradientStyle = System.Windows.Forms.DataVisualization.Charting.GradientStyle.TopBottom
        Me.chartResult.BackSecondaryColor = System.Drawing.Color.White
        Me.chartResult.BorderlineColor = System.Drawing.Color.Wheat
        ChartArea1.AxisX.IsLabelAutoFit = False
        ChartArea1.AxisX.IsStartedFromZero = False
        ChartArea1.AxisX.LabelAutoFitMaxFontSize = 7
        ChartArea1.AxisX.LabelAutoFitMinFontSize = 5
        ChartArea1.AxisX.LabelStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!)
        ChartArea1.AxisX.LabelStyle.Format = "{###,###,###,###}"
        ChartArea1.AxisX.MajorGrid.LineColor = System.Drawing.Color.Gray
        ChartArea1.AxisX.MajorGrid.LineDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Dot
        ChartArea1.AxisY.IsStartedFromZero = False
        ChartArea1.AxisY.LabelAutoFitMaxFontSize = 8
        ChartArea1.AxisY.MajorGrid.LineColor = System.Drawing.Color.Gray
        ChartArea1.AxisY.MajorGrid.LineDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Dot
        ChartArea1.BackColor = System.Drawing.Color.WhiteSmoke
        ChartArea1.BorderDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Solid
        ChartArea1.Name = "ChartArea1"
        Me.chartResult.ChartAreas.Add(ChartArea1)
        Me.chartResult.ContextMenuStrip = Me.ContextMenuStrip1
        Me.chartResult.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chartResult.Location = New System.Drawing.Point(0, 0)
        Me.chartResult.Name = "chartResult"
        Series1.ChartArea = "ChartArea1"
        Series1.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series1.Name = "Series1"
        Me.chartResult.Series.Add(Series1)
        Me.chartResult.Size = New System.Drawing.Size(631, 272)
        Me.chartResult.TabIndex = 0
        Me.chartResult.Text = "Chart1"
        Title1.Name = "Title1"
        Me.chartResult.Titles.Add(Title1)
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AutoScaleToolStripMenuItem, Me.ToolStripSeparator5, Me.SetScaleXAxisToolStripMenuItem, Me.SetScaleYAxisToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(165, 76)
        '
        'AutoScaleToolStripMenuItem
        '
        Me.AutoScaleToolStripMenuItem.Name = "AutoScaleToolStripMenuItem"
        Me.AutoScaleToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.AutoScaleToolStripMenuItem.Text = "Auto Scale"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(161, 6)
        '
        'SetScaleXAxisToolStripMenuItem
        '
        Me.SetScaleXAxisToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MinimumStartToolStripMenuItem, Me.MaximumStopToolStripMenuItem})
        Me.SetScaleXAxisToolStripMenuItem.Name = "SetScaleXAxisToolStripMenuItem"
        Me.SetScaleXAxisToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.SetScaleXAxisToolStripMenuItem.Text = "Set Scale (X-Axis)"
        '
        'MinimumStartToolStripMenuItem
        '
        Me.MinimumStartToolStripMenuItem.Name = "MinimumStartToolStripMenuItem"
        Me.MinimumStartToolStripMenuItem.Size = New System.Drawing.Size(163, 22)
        Me.MinimumStartToolStripMenuItem.Text = "Minimum (Start)"
        '
        'MaximumStopToolStripMenuItem
        '
        Me.MaximumStopToolStripMenuItem.Name = "MaximumStopToolStripMenuItem"
        Me.MaximumStopToolStripMenuItem.Size = New System.Drawing.Size(163, 22)
        Me.MaximumStopToolStripMenuItem.Text = "Maximum (Stop)"
        '
        'SetScaleYAxisToolStripMenuItem
        '
        Me.SetScaleYAxisToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MaximumTopToolStripMenuItem, Me.MinimumBottomToolStripMenuItem})
        Me.SetScaleYAxisToolStripMenuItem.Name = "SetScaleYAxisToolStripMenuItem"
        Me.SetScaleYAxisToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.SetScaleYAxisToolStripMenuItem.Text = "Set Scale (Y-Axis)"
        '
        'MaximumTopToolStripMenuItem
        '
        Me.MaximumTopToolStripMenuItem.Name = "MaximumTopToolStripMenuItem"
        Me.MaximumTopToolStripMenuItem.Size = New System.Drawing.Size(178, 22)
        Me.MaximumTopToolStripMenuItem.Text = "Maximum (Top)"
        '
        'MinimumBottomToolStripMenuItem
        '
        Me.MinimumBottomToolStripMenuItem.Name = "MinimumBottomToolStripMenuItem"
        Me.MinimumBottomToolStripMenuItem.Size = New System.Drawing.Size(178, 22)
        Me.MinimumBottomToolStripMenuItem.Text = "Minimum (Bottom)"
        '
        'PanelTestResult
        '
        Me.PanelTestResult.Controls.Add(Me.btnTestResult)
        Me.PanelTestResult.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelTestResult.Location = New System.Drawing.Point(0, 0)
        Me.PanelTestResult.Name = "PanelTestResult"
        Me.PanelTestResult.Size = New System.Drawing.Size(745, 25)
        Me.PanelTestResult.TabIndex = 1
        '
        'btnTestResult
        '
        Me.btnTestResult.BackColor = System.Drawing.Color.Gainsboro
        Me.btnTestResult.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnTestResult.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTestResult.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTestResult.Location = New System.Drawing.Point(0, 0)
        Me.btnTestResult.Name = "btnTestResult"
        Me.btnTestResult.Size = New System.Drawing.Size(745, 25)
        Me.btnTestResult.TabIndex = 14
        Me.btnTestResult.Tag = "False"
        Me.btnTestResult.Text = "Test Result"
        Me.btnTestResult.UseVisualStyleBackColor = False
        '
        'DeviceStatus
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainerMain)
        Me.Name = "DeviceStatus"
        Me.Size = New System.Drawing.Size(1028, 661)
        Me.SplitContainerMain.Panel1.ResumeLayout(False)
        Me.SplitContainerMain.Panel2.ResumeLayout(False)
        CType(Me.SplitContainerMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerMain.ResumeLayout(False)
        Me.SplitContainerDUTInfo.Panel1.ResumeLayout(False)
        Me.SplitContainerDUTInfo.Panel1.PerformLayout()
        Me.SplitContainerDUTInfo.Panel2.ResumeLayout(False)
        CType(Me.SplitContainerDUTInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerDUTInfo.ResumeLayout(False)
        Me.SplitContainerTestInformation.Panel1.ResumeLayout(False)
        Me.SplitContainerTestInformation.Panel2.ResumeLayout(False)
        CType(Me.SplitContainerTestInformation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerTestInformation.ResumeLayout(False)
        Me.SplitContainerActivityLog.Panel1.ResumeLayout(False)
        Me.SplitContainerActivityLog.Panel2.ResumeLayout(False)
        CType(Me.SplitContainerActivityLog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerActivityLog.ResumeLayout(False)
        Me.PanelActivityLog.ResumeLayout(False)
        Me.SplitContainerTestResult.Panel1.ResumeLayout(False)
        Me.SplitContainerTestResult.Panel2.ResumeLayout(False)
        CType(Me.SplitContainerTestResult, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerTestResult.ResumeLayout(False)
        Me.SplitContainerChart.Panel1.ResumeLayout(False)
        Me.SplitContainerChart.Panel1.PerformLayout()
        Me.SplitContainerChart.Panel2.ResumeLayout(False)
        CType(Me.SplitContainerChart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerChart.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.chartResult, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.PanelTestResult.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents rtbActivityLog As System.Windows.Forms.RichTextBox
    Friend WithEvents lblInterfaceType As System.Windows.Forms.Label
    Friend WithEvents lblModelSerialNumber As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents SplitContainerMain As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainerTestInformation As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainerActivityLog As System.Windows.Forms.SplitContainer
    Friend WithEvents btnActivityLog As System.Windows.Forms.Button
    Friend WithEvents btnTestResult As System.Windows.Forms.Button
    Friend WithEvents SplitContainerTestResult As System.Windows.Forms.SplitContainer
    Friend WithEvents lvRawData As System.Windows.Forms.ListView
    Friend WithEvents RawDataX As System.Windows.Forms.ColumnHeader
    Friend WithEvents RawDataY As System.Windows.Forms.ColumnHeader
    Friend WithEvents chartResult As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents btnAutoScale As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnZoom As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnPrint As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnMarker As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents MarkerToPeakToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MarkerToValleyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AutoScaleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetScaleXAxisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetScaleYAxisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MinimumStartToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MaximumStopToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MaximumTopToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MinimumBottomToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tvTestStatus As Rendalor.Forms.TreeView
    Friend WithEvents PanelTestResult As System.Windows.Forms.Panel
    Friend WithEvents SplitContainerChart As System.Windows.Forms.SplitContainer
    Friend WithEvents PanelActivityLog As System.Windows.Forms.Panel
    Friend WithEvents SplitContainerDUTInfo As System.Windows.Forms.SplitContainer

End Class
