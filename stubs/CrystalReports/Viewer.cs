// Stand-in for CrystalDecisions.Windows.Forms.CrystalReportViewer: shows the data of the report
// it is given (main report and subreports) in grids, one tab each.
using System.Data;
using System.Windows.Forms;
using CrystalDecisions.CrystalReports.Engine;

namespace CrystalDecisions.Windows.Forms
{
    public enum ToolPanelViewType { None, GroupTree, ParameterPanel }

    public class CrystalReportViewer : UserControl
    {
        private readonly TabControl tabs = new TabControl { Dock = DockStyle.Fill };
        private object reportSource;
        public CrystalReportViewer() { Controls.Add(tabs); }
        public bool DisplayGroupTree { get; set; } = true;
        public ToolPanelViewType ToolPanelView { get; set; } = ToolPanelViewType.GroupTree;
        public object ReportSource
        {
            get => reportSource;
            set { reportSource = value; RefreshReport(); }
        }
        public void RefreshReport()
        {
            tabs.TabPages.Clear();
            if (reportSource is ReportDocument doc)
            {
                AddData(doc.Name, doc.DataSource);
                foreach (var sub in doc.Subreports) AddData(sub.Name, sub.DataSource);
            }
        }
        private void AddData(string title, object data)
        {
            if (data is DataSet ds) { foreach (DataTable t in ds.Tables) AddData(title + " - " + t.TableName, t); return; }
            var page = new TabPage(title);
            page.Controls.Add(new DataGridView { Dock = DockStyle.Fill, DataSource = data, ReadOnly = true, AllowUserToAddRows = false });
            tabs.TabPages.Add(page);
        }
    }
}
