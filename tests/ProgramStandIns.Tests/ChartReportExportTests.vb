Imports System.Windows.Forms.DataVisualization.Charting
Imports CrystalDecisions.CrystalReports.Engine

' Mono's WinForms runs its forms on one thread at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The program's charts, reports and data export as its own classes drive them, on the stand-ins
''' for the chart control, the report engine and viewer, and Excel (run under Mono and Xvfb).
''' </summary>
Public Class ChartReportExportTests

    ''' <summary>
    ''' Binding flags that reach private, Friend and public members, both instance and shared, so
    ''' the helpers below can read designer fields and call handlers that are not public.
    ''' </summary>
    Private Const Any As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.Static

    ''' <summary>A Friend member (WithEvents controls are properties) of the program's classes.</summary>
    Private Shared Function Member(target As Object, name As String) As Object
        ' The property is tried first because a WithEvents control compiles to a property over a
        ' hidden field, so a field lookup by the control's name would miss it. If neither exists,
        ' GetField returns Nothing and the GetValue call throws, which fails the test.
        Dim p = target.GetType().GetProperty(name, Any)
        If p IsNot Nothing Then Return p.GetValue(target)
        Return target.GetType().GetField(name, Any).GetValue(target)
    End Function

    ''' <summary>
    ''' Calls a method by name whatever its access. GetMethod without argument types throws if the
    ''' name is overloaded. An exception raised inside the method reaches the test wrapped in a
    ''' TargetInvocationException.
    ''' </summary>
    Private Shared Function Invoke(target As Object, name As String, ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(name, Any).Invoke(target, args)
    End Function

    ''' <summary>
    ''' Walks depth-first, each parent before its children, so controls nested inside panels, tab
    ''' pages or viewer parts are reached as well as the form's direct children.
    ''' </summary>
    Private Shared Iterator Function AllControls(parent As Control) As IEnumerable(Of Control)
        For Each c As Control In parent.Controls
            Yield c
            For Each d In AllControls(c)
                Yield d
            Next
        Next
    End Function

    <Fact>
    Public Sub DutTab_ShowsTheChartOfPointsTheTestSends()
        ' frmMain is never shown. It only supplies UpdateDeviceStatusChart, which writes into
        ' whichever DeviceStatus control it is handed.
        Dim main As New frmMain()
        Dim host As New Form With {.Size = New Size(900, 700)}
        Try
            ' A DUT tab as frmMain adds one for a second device.
            Dim tabs As New TabControl With {.Dock = DockStyle.Fill}
            ' The page name and the DeviceStatus name both use the "model_serial" form built from
            ' the caption's model and serial number.
            Dim page As New TabPage("M1 (S/N: 42)") With {.Name = "M1_42"}
            ' The instrument library (interface types) is loaded from the test library folder.
            Dim settings = CType(GetType(frmMain).Assembly.GetType("Rendalor.My.MySettings").GetProperty("Default", Any).GetValue(Nothing), System.Configuration.ApplicationSettingsBase)
            ' Trailing separators of either kind are trimmed before exactly one is appended, so
            ' "/x/bin/" and "/x/bin" both become "/x/bin/".
            settings("DirTestLibrary") = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c, "\"c) & Path.DirectorySeparatorChar
            ' GetInterfaceType is shared, hence the Nothing target. Its result is held as a plain
            ' Enum, so the test needs no compile-time reference to the enum type.
            Dim noInterface = CType(GetType(frmMain).Assembly.GetType("Rendalor.modGlobal").GetMethod("GetInterfaceType", Any).Invoke(Nothing, {"None"}), [Enum])
            Dim dut As New DeviceStatus("M1", "42", noInterface, "") With {.Name = "M1_42", .Dock = DockStyle.Fill}
            page.Controls.Add(dut)
            tabs.TabPages.Add(page)
            host.Controls.Add(tabs)
            ' The host must be shown and its messages pumped so the controls have handles before
            ' the chart is updated and read back.
            host.Show()
            Application.DoEvents()

            ' Trace data as a test library sends it through the executive.
            Dim args() As Object = {"Gain", New Double() {1000000000.0, 2000000000.0, 3000000000.0}, New Double() {-1.5, -2.0, -2.5}}
            ' Because another argument follows, the ParamArray wraps both. The method therefore
            ' receives two arguments: the Object array (test name, x values in Hz, y values) and
            ' the target DeviceStatus.
            Invoke(main, "UpdateDeviceStatusChart", args, dut)
            Application.DoEvents()

            ' Each of the checks below traces to the arguments sent: the title and series take the
            ' test name, there is one chart point per y value, and there is one raw-data list row
            ' per point.
            Dim chart = CType(Member(dut, "chartResult"), Chart)
            Assert.Equal("Gain", chart.Titles(0).Text)
            Dim points = chart.Series("Gain").Points
            Assert.Equal({-1.5, -2.0, -2.5}, points.Select(Function(p) p.YValues(0)).ToArray())
            Assert.Equal(3, CType(Member(dut, "lvRawData"), ListView).Items.Count)

        Finally
            host.Dispose()
            main.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub DataViewer_PlotsAMeasurementFileInTheChartWindow()
        ' GetTempFileName creates an empty file. It is overwritten with three header-less "x,y"
        ' lines.
        Dim file = Path.GetTempFileName()
        System.IO.File.WriteAllText(file, "1000000000,-1.5" & vbCrLf & "2000000000,-2.25" & vbCrLf & "3000000000,-3" & vbCrLf)
        Dim viewer As New frmDataViewer(Nothing)
        Try
            ' PlotMeasurementFile does not draw inside the viewer. It opens a separate frmChart
            ' window, which the test then looks for among the open forms.
            Invoke(viewer, "PlotMeasurementFile", file, "Gain", "S21")
            Application.DoEvents()

            ' Single fails if no chart window opened, or if one from an earlier step is still
            ' open.
            Dim window = Application.OpenForms.OfType(Of frmChart)().Single()
            Try
                Assert.True(window.Visible)
                Dim chart = CType(Member(window, "chartResult"), Chart)
                ' A header-less two-column file yields one series, named "Y".
                Dim points = chart.Series("Y").Points
                Assert.Equal({1000000000.0, 2000000000.0, 3000000000.0}, points.Select(Function(p) p.XValue).ToArray())
                Assert.Equal({-1.5, -2.25, -3.0}, points.Select(Function(p) p.YValues(0)).ToArray())

                ' The chart control is the one in the program folder, and it draws the trace.
                Assert.Equal(Path.GetDirectoryName(New Uri(GetType(frmMain).Assembly.CodeBase).LocalPath), Path.GetDirectoryName(New Uri(GetType(Chart).Assembly.CodeBase).LocalPath))
                ' Renders the chart offscreen and counts pixels whose blue channel exceeds both
                ' red and green by more than 60. More than 20 such pixels shows that a strongly
                ' blue line was actually drawn.
                Using bmp As New Bitmap(chart.Width, chart.Height)
                    chart.DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
                    Dim traced = 0
                    For x = 0 To bmp.Width - 1
                        For y = 0 To bmp.Height - 1
                            Dim c = bmp.GetPixel(x, y)
                            If c.B > c.R + 60 AndAlso c.B > c.G + 60 Then traced += 1
                        Next
                    Next
                    Assert.True(traced > 20, "trace pixels: " & traced)
                End Using
            Finally
                window.Close()
            End Try
        Finally
            viewer.Dispose()
            System.IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub DataViewer_PlotsEachColumnOfAMultiColumnFileAndALimitNamedByItsHeader()
        Dim file = Path.GetTempFileName()
        Dim viewer As New frmDataViewer(Nothing)
        Try
            ' x and four y columns: one series a column.
            System.IO.File.WriteAllText(file, "1000,-1,-2,-3,-4" & vbCrLf & "2000,-1.5,-2.5,-3.5,-4.5" & vbCrLf)
            Invoke(viewer, "PlotMeasurementFile", file, "Gain", "S21")
            Dim window = Application.OpenForms.OfType(Of frmChart)().Single()
            Try
                Dim chart = CType(Member(window, "chartResult"), Chart)
                Assert.Equal({"Data Series 0", "Data Series 1", "Data Series 2", "Data Series 3"}, chart.Series.Select(Function(x) x.Name).ToArray())
                Assert.Equal({-4.0, -4.5}, chart.Series("Data Series 3").Points.Select(Function(p) p.YValues(0)).ToArray())
            Finally
                window.Close()
            End Try

            ' A third column whose header names the lower limit.
            System.IO.File.WriteAllText(file, "Frequency,Gain,Lower Limit" & vbCrLf & "1000,-1.5,-10" & vbCrLf & "2000,-2.5,-12" & vbCrLf)
            Invoke(viewer, "PlotMeasurementFile", file, "Gain", "S21")
            ' The earlier chart window was closed in the Finally above, so Single finds only the
            ' window this call opened.
            window = Application.OpenForms.OfType(Of frmChart)().Single()
            Try
                Dim chart = CType(Member(window, "chartResult"), Chart)
                Assert.Equal({"Y", "Lower Limit"}, chart.Series.Select(Function(x) x.Name).ToArray())
                Assert.Equal({-10.0, -12.0}, chart.Series("Lower Limit").Points.Select(Function(p) p.YValues(0)).ToArray())
            Finally
                window.Close()
            End Try
        Finally
            viewer.Dispose()
            System.IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub ReportManager_ManufacturingReportShowsItsDataInTheViewer()
        ' Two input tables: two measurement rows for the main report and one row for the test
        ' point subreport. These match the 2 and 1 grid rows asserted below.
        Dim latest As New DataTable("Measurements")
        latest.Columns.Add("TestDescription")
        latest.Columns.Add("Result", GetType(Double))
        latest.Rows.Add("Gain", -1.5)
        latest.Rows.Add("Return Loss", -20.0)
        Dim testPoints As New DataTable("TestPointResults")
        testPoints.Columns.Add("Parameter1", GetType(Double))
        testPoints.Columns.Add("Result", GetType(Double))
        testPoints.Rows.Add(1000000000.0, -1.5)

        Dim managerType = GetType(frmMain).Assembly.GetType("Rendalor.ReportManager")
        ' ReportManager is Friend, so it is created through Activator with nonpublic binding. Its
        ' constructor takes three arguments.
        Dim manager = Activator.CreateInstance(managerType, Any, Nothing, New Object() {"127.0.0.1", "Rendalor", Nothing}, Nothing)
        Dim report = CType(Invoke(manager, "CreateManufacturingTestReport", latest, testPoints), ReportDocument)

        Dim viewer As New frmReportViewer(report)
        Try
            viewer.HideTreeView()
            viewer.Show()
            Application.DoEvents()
            ' Because AllControls goes depth-first, the grids come in control order: the main
            ' report's grid before the subreport's.
            Dim grids = AllControls(viewer).OfType(Of DataGridView)().ToList()
            ' The main report and its test point subreport, each with the rows it was given.
            Assert.Equal(2, grids.Count)
            Assert.Equal({2, 1}, grids.Select(Function(g) g.Rows.Count).ToArray())
        Finally
            viewer.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub DataViewer_ExportWritesTheGridToAFile()
        Dim viewer As New frmDataViewer(Nothing)
        ' The model and serial number of the results last loaded into the grid.
        viewer.GetType().GetField("m_ModelNumber", Any).SetValue(viewer, "M1")
        viewer.GetType().GetField("m_SerialNumber", Any).SetValue(viewer, "SN42")
        Dim exported = Path.Combine(Path.GetTempPath(), "M1_SN42.csv")
        System.IO.File.Delete(exported)
        Try
            Dim grid = CType(Member(viewer, "DataGridViewer"), DataGridView)
            grid.Columns.Add("Test", "Test")
            grid.Columns.Add("Result", "Result")
            grid.Columns.Add("Chart", "Chart")
            ' Without this, the grid's empty new-row placeholder would count as a row when the
            ' grid is exported.
            grid.AllowUserToAddRows = False
            ' The Result cell carries surrounding spaces, and the expected output "-1.5" shows
            ' that the export trims them.
            grid.Rows.Add("Gain", " -1.5 ", "")
            grid.Rows.Add("Return Loss", "-20", "")

            ' The menu handler is called directly, with no sender, so no menu or dialog is
            ' involved.
            Invoke(viewer, "ExportToolStripMenuItem_Click", Nothing, EventArgs.Empty)

            Dim lines = System.IO.File.ReadAllLines(exported)
            ' Expected output: model and serial lines, a "," spacer line, a heading row, then
            ' trimmed values. Only the Test and Result columns appear; the Chart column is left
            ' out.
            Assert.Equal({"Model Number:,M1", "Serial Number:,SN42", ",", "Test,Result", "Gain,-1.5", "Return Loss,-20"}, lines)
        Finally
            viewer.Dispose()
            System.IO.File.Delete(exported)
        End Try
    End Sub

End Class
