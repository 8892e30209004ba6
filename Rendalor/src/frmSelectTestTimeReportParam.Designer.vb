<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectTestTimeReportParam
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblModel = New System.Windows.Forms.Label()
        Me.chkListModel = New System.Windows.Forms.CheckedListBox()
        Me.lblDateFrom = New System.Windows.Forms.Label()
        Me.dateFrom = New System.Windows.Forms.DateTimePicker()
        Me.lblDateTo = New System.Windows.Forms.Label()
        Me.dateTo = New System.Windows.Forms.DateTimePicker()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblModel
        '
        Me.lblModel.Text = "Models:"
        Me.lblModel.Location = New System.Drawing.Point(12, 9)
        Me.lblModel.Name = "lblModel"
        Me.lblModel.Size = New System.Drawing.Size(200, 16)
        Me.lblModel.TabIndex = 0
        '
        'chkListModel
        '
        Me.chkListModel.CheckOnClick = True
        Me.chkListModel.Location = New System.Drawing.Point(12, 28)
        Me.chkListModel.Name = "chkListModel"
        Me.chkListModel.Size = New System.Drawing.Size(336, 184)
        Me.chkListModel.TabIndex = 1
        '
        'lblDateFrom
        '
        Me.lblDateFrom.Text = "Shipped from:"
        Me.lblDateFrom.Location = New System.Drawing.Point(12, 227)
        Me.lblDateFrom.Name = "lblDateFrom"
        Me.lblDateFrom.Size = New System.Drawing.Size(80, 16)
        Me.lblDateFrom.TabIndex = 2
        '
        'dateFrom
        '
        Me.dateFrom.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dateFrom.Location = New System.Drawing.Point(98, 224)
        Me.dateFrom.Name = "dateFrom"
        Me.dateFrom.Size = New System.Drawing.Size(250, 20)
        Me.dateFrom.TabIndex = 3
        '
        'lblDateTo
        '
        Me.lblDateTo.Text = "to:"
        Me.lblDateTo.Location = New System.Drawing.Point(12, 253)
        Me.lblDateTo.Name = "lblDateTo"
        Me.lblDateTo.Size = New System.Drawing.Size(80, 16)
        Me.lblDateTo.TabIndex = 4
        '
        'dateTo
        '
        Me.dateTo.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dateTo.Location = New System.Drawing.Point(98, 250)
        Me.dateTo.Name = "dateTo"
        Me.dateTo.Size = New System.Drawing.Size(250, 20)
        Me.dateTo.TabIndex = 5
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Text = "&OK"
        Me.btnOK.Location = New System.Drawing.Point(192, 295)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 6
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.Location = New System.Drawing.Point(273, 295)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 7
        '
        'frmSelectTestTimeReportParam
        '
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(360, 330)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.dateTo)
        Me.Controls.Add(Me.lblDateTo)
        Me.Controls.Add(Me.dateFrom)
        Me.Controls.Add(Me.lblDateFrom)
        Me.Controls.Add(Me.chkListModel)
        Me.Controls.Add(Me.lblModel)
        Me.Name = "frmSelectTestTimeReportParam"
        Me.Text = "Test Time Report"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblModel As System.Windows.Forms.Label
    Friend WithEvents chkListModel As System.Windows.Forms.CheckedListBox
    Friend WithEvents lblDateFrom As System.Windows.Forms.Label
    Friend WithEvents dateFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblDateTo As System.Windows.Forms.Label
    Friend WithEvents dateTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

End Class
