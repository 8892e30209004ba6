''' <summary>
''' New calibration: the model (from the service product models), serial number, customer and
''' Rendalor reference of the unit to calibrate.
''' </summary>
Public Class frmNewCal
    ''' <summary>
    ''' Supplied by the caller and used only in Load to fetch the model list.
    ''' </summary>
    Private adapter As DatabaseLibrary.Adapter

    Public Sub New(ByRef execAdapter As DatabaseLibrary.Adapter)
        InitializeComponent()
        adapter = execAdapter
    End Sub

    Private Sub frmNewCal_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim models As New DataTable
        ' On failure the dialog returns Cancel and closes before the grid is filled.
        If Not adapter.GetServiceProductModels(models) Then
            MsgBox("Failed to get Model list from Product table!", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Error")
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
            Return
        End If

        ' Only the models the licence enables are offered.
        For Each row As DataRow In models.Rows
            If Not myLicense.IsEnabledModelID(CLng(row("ModelID"))) Then
                row.Delete()
            End If
        Next
        ' Rows marked deleted in the loop are removed here, so the revision pass and the grid see
        ' only enabled models.
        models.AcceptChanges()

        ' The Revision column goes right after ModelDescription. If ModelDescription is at ordinal
        ' 1, Revision takes ordinal 2 and the later columns shift right.
        testExecutive.AddRevisionColumnToModelsDataTable(models, models.Columns("ModelDescription").Ordinal + 1)
        dgvModelNumber.DataSource = models.DefaultView
        ' ModelID stays in the bound table but is not shown.
        dgvModelNumber.Columns("ModelID").Visible = False
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If dgvModelNumber.SelectedRows.Count = 0 Then
            MsgBox("Please select a model!", MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If
        ' A serial number of only spaces counts as empty. OK is returned only when a model row is
        ' selected and this check passes.
        If txtSerNum.Text.Trim = "" Then
            MsgBox("Please enter the serial number!", MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
