<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAddDUT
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
        Me.lblSN = New System.Windows.Forms.Label()
        Me.cmbSN = New System.Windows.Forms.ComboBox()
        Me.lblInterface = New System.Windows.Forms.Label()
        Me.cmbInterface = New System.Windows.Forms.ComboBox()
        Me.lblAddress = New System.Windows.Forms.Label()
        Me.txtAddress = New System.Windows.Forms.TextBox()
        Me.lblPort = New System.Windows.Forms.Label()
        Me.txtPort = New System.Windows.Forms.TextBox()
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
        'lblSN
        '
        Me.lblSN.Text = "Serial Number:"
        Me.lblSN.Location = New System.Drawing.Point(12, 224)
        Me.lblSN.Name = "lblSN"
        Me.lblSN.Size = New System.Drawing.Size(100, 16)
        Me.lblSN.TabIndex = 1
        '
        'cmbSN
        '
        Me.cmbSN.Location = New System.Drawing.Point(118, 221)
        Me.cmbSN.Name = "cmbSN"
        Me.cmbSN.Size = New System.Drawing.Size(200, 21)
        Me.cmbSN.TabIndex = 2
        '
        'lblInterface
        '
        Me.lblInterface.Text = "Interface:"
        Me.lblInterface.Location = New System.Drawing.Point(12, 251)
        Me.lblInterface.Name = "lblInterface"
        Me.lblInterface.Size = New System.Drawing.Size(100, 16)
        Me.lblInterface.TabIndex = 3
        '
        'cmbInterface
        '
        Me.cmbInterface.Location = New System.Drawing.Point(118, 248)
        Me.cmbInterface.Name = "cmbInterface"
        Me.cmbInterface.Size = New System.Drawing.Size(200, 21)
        Me.cmbInterface.TabIndex = 4
        '
        'lblAddress
        '
        Me.lblAddress.Text = "Address:"
        Me.lblAddress.Location = New System.Drawing.Point(12, 278)
        Me.lblAddress.Name = "lblAddress"
        Me.lblAddress.Size = New System.Drawing.Size(100, 16)
        Me.lblAddress.TabIndex = 5
        '
        'txtAddress
        '
        Me.txtAddress.Location = New System.Drawing.Point(118, 275)
        Me.txtAddress.Name = "txtAddress"
        Me.txtAddress.Size = New System.Drawing.Size(200, 20)
        Me.txtAddress.TabIndex = 6
        '
        'lblPort
        '
        Me.lblPort.Text = "Port:"
        Me.lblPort.Location = New System.Drawing.Point(12, 305)
        Me.lblPort.Name = "lblPort"
        Me.lblPort.Size = New System.Drawing.Size(100, 16)
        Me.lblPort.TabIndex = 7
        '
        'txtPort
        '
        Me.txtPort.Location = New System.Drawing.Point(118, 302)
        Me.txtPort.Name = "txtPort"
        Me.txtPort.Size = New System.Drawing.Size(80, 20)
        Me.txtPort.TabIndex = 8
        '
        'btnOK
        '
        Me.btnOK.Text = "&OK"
        Me.btnOK.Location = New System.Drawing.Point(312, 328)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 9
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.Location = New System.Drawing.Point(393, 328)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 10
        '
        'frmAddDUT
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
        Me.ClientSize = New System.Drawing.Size(480, 360)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txtPort)
        Me.Controls.Add(Me.lblPort)
        Me.Controls.Add(Me.txtAddress)
        Me.Controls.Add(Me.lblAddress)
        Me.Controls.Add(Me.cmbInterface)
        Me.Controls.Add(Me.lblInterface)
        Me.Controls.Add(Me.cmbSN)
        Me.Controls.Add(Me.lblSN)
        Me.Controls.Add(Me.dgvModelNumber)
        Me.Name = "frmAddDUT"
        Me.Text = "Add DUT"
        CType(Me.dgvModelNumber, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgvModelNumber As System.Windows.Forms.DataGridView
    Friend WithEvents lblSN As System.Windows.Forms.Label
    Friend WithEvents cmbSN As System.Windows.Forms.ComboBox
    Friend WithEvents lblInterface As System.Windows.Forms.Label
    Friend WithEvents cmbInterface As System.Windows.Forms.ComboBox
    Friend WithEvents lblAddress As System.Windows.Forms.Label
    Friend WithEvents txtAddress As System.Windows.Forms.TextBox
    Friend WithEvents lblPort As System.Windows.Forms.Label
    Friend WithEvents txtPort As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

End Class
