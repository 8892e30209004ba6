<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewCal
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
        Me.dgvModelNumber = New System.Windows.Forms.DataGridView()
        Me.lblSerNum = New System.Windows.Forms.Label()
        Me.txtSerNum = New System.Windows.Forms.TextBox()
        Me.lblCustName = New System.Windows.Forms.Label()
        Me.txtCustName = New System.Windows.Forms.TextBox()
        Me.lblRendalorRef = New System.Windows.Forms.Label()
        Me.txtRendalorRef = New System.Windows.Forms.TextBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        CType(Me.dgvModelNumber, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvModelNumber
        '
        Me.dgvModelNumber.AllowUserToAddRows = False
        Me.dgvModelNumber.AllowUserToDeleteRows = False
        Me.dgvModelNumber.ReadOnly = True
        Me.dgvModelNumber.MultiSelect = False
        Me.dgvModelNumber.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvModelNumber.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvModelNumber.RowHeadersVisible = False
        Me.dgvModelNumber.Location = New System.Drawing.Point(12, 12)
        Me.dgvModelNumber.Name = "dgvModelNumber"
        Me.dgvModelNumber.Size = New System.Drawing.Size(456, 200)
        Me.dgvModelNumber.TabIndex = 0
        '
        'lblSerNum
        '
        Me.lblSerNum.Text = "Serial Number:"
        Me.lblSerNum.Location = New System.Drawing.Point(12, 224)
        Me.lblSerNum.Name = "lblSerNum"
        Me.lblSerNum.Size = New System.Drawing.Size(120, 16)
        Me.lblSerNum.TabIndex = 1
        '
        'txtSerNum
        '
        Me.txtSerNum.Location = New System.Drawing.Point(138, 221)
        Me.txtSerNum.Name = "txtSerNum"
        Me.txtSerNum.Size = New System.Drawing.Size(200, 20)
        Me.txtSerNum.TabIndex = 2
        '
        'lblCustName
        '
        Me.lblCustName.Text = "Customer:"
        Me.lblCustName.Location = New System.Drawing.Point(12, 251)
        Me.lblCustName.Name = "lblCustName"
        Me.lblCustName.Size = New System.Drawing.Size(120, 16)
        Me.lblCustName.TabIndex = 3
        '
        'txtCustName
        '
        Me.txtCustName.Location = New System.Drawing.Point(138, 248)
        Me.txtCustName.Name = "txtCustName"
        Me.txtCustName.Size = New System.Drawing.Size(330, 20)
        Me.txtCustName.TabIndex = 4
        '
        'lblRendalorRef
        '
        Me.lblRendalorRef.Text = "Rendalor Reference:"
        Me.lblRendalorRef.Location = New System.Drawing.Point(12, 278)
        Me.lblRendalorRef.Name = "lblRendalorRef"
        Me.lblRendalorRef.Size = New System.Drawing.Size(120, 16)
        Me.lblRendalorRef.TabIndex = 5
        '
        'txtRendalorRef
        '
        Me.txtRendalorRef.Location = New System.Drawing.Point(138, 275)
        Me.txtRendalorRef.Name = "txtRendalorRef"
        Me.txtRendalorRef.Size = New System.Drawing.Size(200, 20)
        Me.txtRendalorRef.TabIndex = 6
        '
        'btnOK
        '
        Me.btnOK.Text = "&OK"
        Me.btnOK.Location = New System.Drawing.Point(312, 300)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 7
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.Location = New System.Drawing.Point(393, 300)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 8
        '
        'frmNewCal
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
        Me.ClientSize = New System.Drawing.Size(480, 330)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txtRendalorRef)
        Me.Controls.Add(Me.lblRendalorRef)
        Me.Controls.Add(Me.txtCustName)
        Me.Controls.Add(Me.lblCustName)
        Me.Controls.Add(Me.txtSerNum)
        Me.Controls.Add(Me.lblSerNum)
        Me.Controls.Add(Me.dgvModelNumber)
        Me.Name = "frmNewCal"
        Me.Text = "New Calibration"
        CType(Me.dgvModelNumber, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgvModelNumber As System.Windows.Forms.DataGridView
    Friend WithEvents lblSerNum As System.Windows.Forms.Label
    Friend WithEvents txtSerNum As System.Windows.Forms.TextBox
    Friend WithEvents lblCustName As System.Windows.Forms.Label
    Friend WithEvents txtCustName As System.Windows.Forms.TextBox
    Friend WithEvents lblRendalorRef As System.Windows.Forms.Label
    Friend WithEvents txtRendalorRef As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

End Class
