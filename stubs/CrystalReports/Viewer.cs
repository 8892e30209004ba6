// Stand-in for CrystalDecisions.Windows.Forms.CrystalReportViewer: shows the report it is given
// as data, one tab a table (main report and subreports, in grids), with a tab of the parameter
// values and formula field texts the program set; the group tree on the left lists the tabs and
// hides when ToolPanelView is None (or DisplayGroupTree is False).
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using CrystalDecisions.CrystalReports.Engine;

namespace CrystalDecisions.Windows.Forms
{
    public enum ToolPanelViewType { None, GroupTree, ParameterPanel }

    public class CrystalReportViewer : UserControl
    {
        private readonly TabControl tabs = new TabControl { Dock = DockStyle.Fill };
        private readonly ListBox groupTree = new ListBox { Dock = DockStyle.Left, Width = 200, IntegralHeight = false };
        private object reportSource;
        private ToolPanelViewType toolPanelView = ToolPanelViewType.GroupTree;

        public CrystalReportViewer()
        {
            Controls.Add(tabs);
            Controls.Add(groupTree);
            groupTree.SelectedIndexChanged += (s, e) => { if (groupTree.SelectedIndex >= 0 && groupTree.SelectedIndex < tabs.TabPages.Count) tabs.SelectedIndex = groupTree.SelectedIndex; };
        }

        public bool DisplayGroupTree
        {
            get => groupTree.Visible;
            set => groupTree.Visible = value;
        }

        public ToolPanelViewType ToolPanelView
        {
            get => toolPanelView;
            // ParameterPanel still shows the tab list here, just as GroupTree does, while the real
            // viewer shows its parameter panel in that case.
            set { toolPanelView = value; groupTree.Visible = value != ToolPanelViewType.None; }
        }

        public object ReportSource
        {
            get => reportSource;
            set { reportSource = value; RefreshReport(); }
        }

        public void RefreshReport()
        {
            tabs.TabPages.Clear();
            groupTree.Items.Clear();
            // Any other source, such as a report file path, leaves the viewer blank, while the
            // real viewer also opens a report from a path string.
            if (reportSource is ReportDocument doc)
            {
                AddData(doc.Name, doc.DataSource);
                foreach (var sub in doc.Subreports) AddData(sub.Name, sub.DataSource);
                AddValues(doc);
            }
        }

        private void AddData(string title, object data)
        {
            if (data is DataSet ds) { foreach (DataTable t in ds.Tables) AddData(title + " - " + t.TableName, t); return; }
            var page = new TabPage(title);
            page.Controls.Add(new DataGridView { Dock = DockStyle.Fill, DataSource = data, ReadOnly = true, AllowUserToAddRows = false });
            tabs.TabPages.Add(page);
            groupTree.Items.Add(title);
        }

        private void AddValues(ReportDocument doc)
        {
            var values = doc.ParameterValues.Select(p => new ListViewItem(new[] { "Parameter", p.Key, System.Convert.ToString(p.Value) }))
                .Concat(doc.DataDefinition.FormulaFields.Cast<FormulaFieldDefinition>().Select(f => new ListViewItem(new[] { "Formula", f.Name, f.Text })))
                .ToArray();
            if (values.Length == 0) return;
            var list = new ListView { Dock = DockStyle.Fill, View = View.Details, FullRowSelect = true };
            list.Columns.Add("Kind", 80); list.Columns.Add("Name", 160); list.Columns.Add("Value", 300);
            list.Items.AddRange(values);
            var page = new TabPage("Parameters");
            page.Controls.Add(list);
            tabs.TabPages.Add(page);
            groupTree.Items.Add("Parameters");
        }
    }
}
