<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChart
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
        Me.components = New System.ComponentModel.Container()
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend1 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Title1 As System.Windows.Forms.DataVisualization.Charting.Title = New System.Windows.Forms.DataVisualization.Charting.Title()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmChart))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.btnSave = New System.Windows.Forms.ToolStripSplitButton()
        Me.SaveDataMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveChartMenuItem = New System.Windows.Forms.ToolStripMenuItem()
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
        Me.btnHideChart = New System.Windows.Forms.ToolStripButton()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.lvRawData = New System.Windows.Forms.ListView()
        Me.ColumnHeader33 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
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
        Me.Panel1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.chartResult, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btnClose)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 511)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(792, 55)
        Me.Panel1.TabIndex = 1
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(705, 20)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 0
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'ToolStrip1
        '
        Me.ToolStrip1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnSave, Me.ToolStripSeparator6, Me.btnPrint, Me.ToolStripSeparator3, Me.ToolStripSeparator7, Me.btnAutoScale, Me.ToolStripSeparator1, Me.btnZoom, Me.ToolStripSeparator2, Me.btnMarker, Me.ToolStripSeparator4, Me.btnHideChart})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(792, 25)
        Me.ToolStrip1.TabIndex = 5
        '
        'btnSave
        '
        Me.btnSave.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SaveDataMenuItem, Me.SaveChartMenuItem})
        Me.btnSave.Image = CType(resources.GetObject("btnSave.Image"), System.Drawing.Image)
        Me.btnSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(63, 22)
        Me.btnSave.Text = "Save"
        '
        'SaveDataMenuItem
        '
        Me.SaveDataMenuItem.Name = "SaveDataMenuItem"
        Me.SaveDataMenuItem.Size = New System.Drawing.Size(101, 22)
        Me.SaveDataMenuItem.Text = "Data"
        '
        'SaveChartMenuItem
        '
        Me.SaveChartMenuItem.Name = "SaveChartMenuItem"
        Me.SaveChartMenuItem.Size = New System.Drawing.Size(101, 22)
        Me.SaveChartMenuItem.Text = "Chart"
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
        Me.btnPrint.Size = New System.Drawing.Size(49, 22)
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
        Me.btnAutoScale.Size = New System.Drawing.Size(78, 22)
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
        Me.btnZoom.Size = New System.Drawing.Size(53, 22)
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
        Me.btnMarker.Size = New System.Drawing.Size(72, 22)
        Me.btnMarker.Text = "Marker"
        '
        'MarkerToPeakToolStripMenuItem
        '
        Me.MarkerToPeakToolStripMenuItem.CheckOnClick = True
        Me.MarkerToPeakToolStripMenuItem.Name = "MarkerToPeakToolStripMenuItem"
        Me.MarkerToPeakToolStripMenuItem.Size = New System.Drawing.Size(151, 22)
        Me.MarkerToPeakToolStripMenuItem.Text = "Marker to Peak"
        Me.MarkerToPeakToolStripMenuItem.ToolTipText = "Set marker to peak"
        '
        'MarkerToValleyToolStripMenuItem
        '
        Me.MarkerToValleyToolStripMenuItem.CheckOnClick = True
        Me.MarkerToValleyToolStripMenuItem.Name = "MarkerToValleyToolStripMenuItem"
        Me.MarkerToValleyToolStripMenuItem.Size = New System.Drawing.Size(151, 22)
        Me.MarkerToValleyToolStripMenuItem.Text = "Marker to Valley"
        Me.MarkerToValleyToolStripMenuItem.ToolTipText = "Set marker to valley"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'btnHideChart
        '
        Me.btnHideChart.CheckOnClick = True
        Me.btnHideChart.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnHideChart.Image = CType(resources.GetObject("btnHideChart.Image"), System.Drawing.Image)
        Me.btnHideChart.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnHideChart.Name = "btnHideChart"
        Me.btnHideChart.Size = New System.Drawing.Size(62, 22)
        Me.btnHideChart.Text = "Hide Chart"
        '
        'Panel2
        '
        Me.Panel2.Location = New System.Drawing.Point(107, 119)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Padding = New System.Windows.Forms.Padding(8)
        Me.Panel2.Size = New System.Drawing.Size(792, 486)
        Me.Panel2.TabIndex = 6
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 25)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.lvRawData)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.chartResult)
        Me.SplitContainer1.Size = New System.Drawing.Size(792, 486)
        Me.SplitContainer1.SplitterDistance = 184
        Me.SplitContainer1.TabIndex = 0
        '
        'lvRawData
        '
        Me.lvRawData.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvRawData.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader33})
        Me.lvRawData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvRawData.FullRowSelect = True
        Me.lvRawData.GridLines = True
        Me.lvRawData.Location = New System.Drawing.Point(0, 0)
        Me.lvRawData.MultiSelect = False
        Me.lvRawData.Name = "lvRawData"
        Me.lvRawData.Size = New System.Drawing.Size(180, 482)
        Me.lvRawData.TabIndex = 2
        Me.lvRawData.UseCompatibleStateImageBehavior = False
        Me.lvRawData.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader33
        '
        Me.ColumnHeader33.Text = "X"
        Me.ColumnHeader33.Width = 50
        '
        'chartResult
        '
        Me.chartResult.AllowDrop = True
        Me.chartResult.BackColor = System.Drawing.Color.Gainsboro
        Me.chartResult.BackGradientStyle = System.Windows.Forms.DataVisualization.Charting.GradientStyle.TopBottom
        Me.chartResult.BackSecondaryColor = System.Drawing.Color.White
        Me.chartResult.BorderlineColor = System.Drawing.Color.Wheat
        ChartArea1.AxisX.IsLabelAutoFit = False
        ChartArea1.AxisX.LabelAutoFitMaxFontSize = 7
        ChartArea1.AxisX.LabelAutoFitMinFontSize = 5
        ChartArea1.AxisX.LabelStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Legend1.BackColor = System.Drawing.Color.Transparent
        Legend1.BorderColor = System.Drawing.Color.Black
        Legend1.Enabled = False
        Legend1.Name = "Legend1"
        Me.chartResult.Legends.Add(Legend1)
        Me.chartResult.Location = New System.Drawing.Point(0, 0)
        Me.chartResult.Name = "chartResult"
        Series1.ChartArea = "ChartArea1"
        Series1.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series1.Legend = "Legend1"
        Series1.Name = "Series1"
        Me.chartResult.Series.Add(Series1)
        Me.chartResult.Size = New System.Drawing.Size(600, 482)
        Me.chartResult.TabIndex = 1
        Me.chartResult.Text = "Chart1"
        Title1.Name = "Title1"
        Me.chartResult.Titles.Add(Title1)
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AutoScaleToolStripMenuItem, Me.ToolStripSeparator5, Me.SetScaleXAxisToolStripMenuItem, Me.SetScaleYAxisToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(160, 76)
        '
        'AutoScaleToolStripMenuItem
        '
        Me.AutoScaleToolStripMenuItem.Name = "AutoScaleToolStripMenuItem"
        Me.AutoScaleToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.AutoScaleToolStripMenuItem.Text = "Auto Scale"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(156, 6)
        '
        'SetScaleXAxisToolStripMenuItem
        '
        Me.SetScaleXAxisToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MinimumStartToolStripMenuItem, Me.MaximumStopToolStripMenuItem})
        Me.SetScaleXAxisToolStripMenuItem.Name = "SetScaleXAxisToolStripMenuItem"
        Me.SetScaleXAxisToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.SetScaleXAxisToolStripMenuItem.Text = "Set Scale (X-Axis)"
        '
        'MinimumStartToolStripMenuItem
        '
        Me.MinimumStartToolStripMenuItem.Name = "MinimumStartToolStripMenuItem"
        Me.MinimumStartToolStripMenuItem.Size = New System.Drawing.Size(151, 22)
        Me.MinimumStartToolStripMenuItem.Text = "Minimum (Start)"
        '
        'MaximumStopToolStripMenuItem
        '
        Me.MaximumStopToolStripMenuItem.Name = "MaximumStopToolStripMenuItem"
        Me.MaximumStopToolStripMenuItem.Size = New System.Drawing.Size(151, 22)
        Me.MaximumStopToolStripMenuItem.Text = "Maximum (Stop)"
        '
        'SetScaleYAxisToolStripMenuItem
        '
        Me.SetScaleYAxisToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MaximumTopToolStripMenuItem, Me.MinimumBottomToolStripMenuItem})
        Me.SetScaleYAxisToolStripMenuItem.Name = "SetScaleYAxisToolStripMenuItem"
        Me.SetScaleYAxisToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.SetScaleYAxisToolStripMenuItem.Text = "Set Scale (Y-Axis)"
        '
        'MaximumTopToolStripMenuItem
        '
        Me.MaximumTopToolStripMenuItem.Name = "MaximumTopToolStripMenuItem"
        Me.MaximumTopToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.MaximumTopToolStripMenuItem.Text = "Maximum (Top)"
        '
        'MinimumBottomToolStripMenuItem
        '
        Me.MinimumBottomToolStripMenuItem.Name = "MinimumBottomToolStripMenuItem"
        Me.MinimumBottomToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.MinimumBottomToolStripMenuItem.Text = "Minimum (Bottom)"
        '
        'frmChart
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(792, 566)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.Name = "frmChart"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Chart"
        Me.Panel1.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.chartResult, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents btnAutoScale As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnZoom As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnMarker As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents MarkerToPeakToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MarkerToValleyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnPrint As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents lvRawData As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader33 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chartResult As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AutoScaleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SetScaleXAxisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MinimumStartToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MaximumStopToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetScaleYAxisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MaximumTopToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MinimumBottomToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnSave As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents SaveDataMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveChartMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnHideChart As System.Windows.Forms.ToolStripButton
End Class
