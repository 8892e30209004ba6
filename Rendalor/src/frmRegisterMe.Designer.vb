<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRegisterMe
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
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.lblLicenseFile = New System.Windows.Forms.Label()
        Me.txtLicenseFile = New System.Windows.Forms.TextBox()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.btnRegister = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblMessage
        '
        Me.lblMessage.Location = New System.Drawing.Point(12, 12)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(436, 60)
        Me.lblMessage.TabIndex = 0
        '
        'lblLicenseFile
        '
        Me.lblLicenseFile.Text = "Licence file:"
        Me.lblLicenseFile.Location = New System.Drawing.Point(12, 84)
        Me.lblLicenseFile.Name = "lblLicenseFile"
        Me.lblLicenseFile.Size = New System.Drawing.Size(436, 16)
        Me.lblLicenseFile.TabIndex = 1
        '
        'txtLicenseFile
        '
        Me.txtLicenseFile.Location = New System.Drawing.Point(12, 104)
        Me.txtLicenseFile.Name = "txtLicenseFile"
        Me.txtLicenseFile.Size = New System.Drawing.Size(355, 20)
        Me.txtLicenseFile.TabIndex = 2
        '
        'btnBrowse
        '
        Me.btnBrowse.Text = "&Browse..."
        Me.btnBrowse.Location = New System.Drawing.Point(373, 102)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(75, 23)
        Me.btnBrowse.TabIndex = 3
        '
        'btnRegister
        '
        Me.btnRegister.Text = "&Register"
        Me.btnRegister.Location = New System.Drawing.Point(292, 160)
        Me.btnRegister.Name = "btnRegister"
        Me.btnRegister.Size = New System.Drawing.Size(75, 23)
        Me.btnRegister.TabIndex = 4
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Text = "&Close"
        Me.btnClose.Location = New System.Drawing.Point(373, 160)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 5
        '
        'frmRegisterMe
        '
        Me.AcceptButton = Me.btnRegister
        Me.CancelButton = Me.btnClose
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(460, 200)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnRegister)
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.txtLicenseFile)
        Me.Controls.Add(Me.lblLicenseFile)
        Me.Controls.Add(Me.lblMessage)
        Me.Name = "frmRegisterMe"
        Me.Text = "Register"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents lblLicenseFile As System.Windows.Forms.Label
    Friend WithEvents txtLicenseFile As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents btnRegister As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button

End Class
