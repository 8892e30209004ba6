''' <summary>
''' Shows a table (set by the caller through DataGridView1.DataSource).
''' </summary>
Public Class frmDataGridViewer

End Class
