Imports Rendalor.DatabaseLibrary
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditCalInfo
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
        Me.btnOK = New System.Windows.Forms.Button()
        Me.LabelModel = New System.Windows.Forms.Label()
        Me.LabelSN = New System.Windows.Forms.Label()
        Me.LabelCustName = New System.Windows.Forms.Label()
        Me.LabelRendalorRef = New System.Windows.Forms.Label()
        Me.LabelCalStat = New System.Windows.Forms.Label()
        Me.LabelCalStart = New System.Windows.Forms.Label()
        Me.LabelNotes = New System.Windows.Forms.Label()
        Me.txtCustName = New System.Windows.Forms.TextBox()
        Me.txtRendalorRef = New System.Windows.Forms.TextBox()
        Me.txtNotes = New System.Windows.Forms.TextBox()
        Me.txtModel = New System.Windows.Forms.TextBox()
        Me.txtSerNum = New System.Windows.Forms.TextBox()
        Me.txtCalStat = New System.Windows.Forms.TextBox()
        Me.txtCalDate = New System.Windows.Forms.TextBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(117, 467)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(67, 23)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "&OK"
        '
        'LabelModel
        '
        Me.LabelModel.AutoSize = True
        Me.LabelModel.Location = New System.Drawing.Point(30, 29)
        Me.LabelModel.Name = "LabelModel"
        Me.LabelModel.Size = New System.Drawing.Size(39, 13)
        Me.LabelModel.TabIndex = 6
        Me.LabelModel.Text = "Model:"
        '
        'LabelSN
        '
        Me.LabelSN.AutoSize = True
        Me.LabelSN.Location = New System.Drawing.Point(30, 64)
        Me.LabelSN.Name = "LabelSN"
        Me.LabelSN.Size = New System.Drawing.Size(76, 13)
        Me.LabelSN.TabIndex = 7
        Me.LabelSN.Text = "Serial Number:"
        '
        'LabelCustName
        '
        Me.LabelCustName.AutoSize = True
        Me.LabelCustName.Location = New System.Drawing.Point(30, 108)
        Me.LabelCustName.Name = "LabelCustName"
        Me.LabelCustName.Size = New System.Drawing.Size(82, 13)
        Me.LabelCustName.TabIndex = 8
        Me.LabelCustName.Text = "CustomerName:"
        '
        'LabelRendalorRef
        '
        Me.LabelRendalorRef.AutoSize = True
        Me.LabelRendalorRef.Location = New System.Drawing.Point(30, 147)
        Me.LabelRendalorRef.Name = "LabelRendalorRef"
        Me.LabelRendalorRef.Size = New System.Drawing.Size(95, 13)
        Me.LabelRendalorRef.TabIndex = 9
        Me.LabelRendalorRef.Text = "Rendalor Reference:"
        '
        'LabelCalStat
        '
        Me.LabelCalStat.AutoSize = True
        Me.LabelCalStat.Location = New System.Drawing.Point(30, 193)
        Me.LabelCalStat.Name = "LabelCalStat"
        Me.LabelCalStat.Size = New System.Drawing.Size(58, 13)
        Me.LabelCalStat.TabIndex = 10
        Me.LabelCalStat.Text = "Cal Status:"
        '
        'LabelCalStart
        '
        Me.LabelCalStart.AutoSize = True
        Me.LabelCalStart.Location = New System.Drawing.Point(30, 241)
        Me.LabelCalStart.Name = "LabelCalStart"
        Me.LabelCalStart.Size = New System.Drawing.Size(110, 13)
        Me.LabelCalStart.TabIndex = 11
        Me.LabelCalStart.Text = "Calibration Start Date:"
        '
        'LabelNotes
        '
        Me.LabelNotes.AutoSize = True
        Me.LabelNotes.Location = New System.Drawing.Point(30, 294)
        Me.LabelNotes.Name = "LabelNotes"
        Me.LabelNotes.Size = New System.Drawing.Size(38, 13)
        Me.LabelNotes.TabIndex = 13
        Me.LabelNotes.Text = "Notes:"
        '
        'txtCustName
        '
        Me.txtCustName.Location = New System.Drawing.Point(192, 108)
        Me.txtCustName.Name = "txtCustName"
        Me.txtCustName.Size = New System.Drawing.Size(146, 20)
        Me.txtCustName.TabIndex = 14
        '
        'txtRendalorRef
        '
        Me.txtRendalorRef.Location = New System.Drawing.Point(192, 147)
        Me.txtRendalorRef.Name = "txtRendalorRef"
        Me.txtRendalorRef.Size = New System.Drawing.Size(146, 20)
        Me.txtRendalorRef.TabIndex = 15
        '
        'txtNotes
        '
        Me.txtNotes.Location = New System.Drawing.Point(33, 324)
        Me.txtNotes.Multiline = True
        Me.txtNotes.Name = "txtNotes"
        Me.txtNotes.Size = New System.Drawing.Size(305, 127)
        Me.txtNotes.TabIndex = 16
        '
        'txtModel
        '
        Me.txtModel.Enabled = False
        Me.txtModel.Location = New System.Drawing.Point(192, 29)
        Me.txtModel.Name = "txtModel"
        Me.txtModel.Size = New System.Drawing.Size(146, 20)
        Me.txtModel.TabIndex = 17
        '
        'txtSerNum
        '
        Me.txtSerNum.Enabled = False
        Me.txtSerNum.Location = New System.Drawing.Point(192, 64)
        Me.txtSerNum.Name = "txtSerNum"
        Me.txtSerNum.Size = New System.Drawing.Size(146, 20)
        Me.txtSerNum.TabIndex = 18
        '
        'txtCalStat
        '
        Me.txtCalStat.Enabled = False
        Me.txtCalStat.Location = New System.Drawing.Point(192, 193)
        Me.txtCalStat.Name = "txtCalStat"
        Me.txtCalStat.Size = New System.Drawing.Size(146, 20)
        Me.txtCalStat.TabIndex = 19
        '
        'txtCalDate
        '
        Me.txtCalDate.Enabled = False
        Me.txtCalDate.Location = New System.Drawing.Point(192, 241)
        Me.txtCalDate.Name = "txtCalDate"
        Me.txtCalDate.Size = New System.Drawing.Size(146, 20)
        Me.txtCalDate.TabIndex = 20
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(202, 467)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(67, 23)
        Me.btnCancel.TabIndex = 22
        Me.btnCancel.Text = "&Cancel"
        '
        'frmEditCalInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(366, 502)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.txtCalDate)
        Me.Controls.Add(Me.txtCalStat)
        Me.Controls.Add(Me.txtSerNum)
        Me.Controls.Add(Me.txtModel)
        Me.Controls.Add(Me.txtNotes)
        Me.Controls.Add(Me.txtRendalorRef)
        Me.Controls.Add(Me.txtCustName)
        Me.Controls.Add(Me.LabelNotes)
        Me.Controls.Add(Me.LabelCalStart)
        Me.Controls.Add(Me.LabelCalStat)
        Me.Controls.Add(Me.LabelRendalorRef)
        Me.Controls.Add(Me.LabelCustName)
        Me.Controls.Add(Me.LabelSN)
        Me.Controls.Add(Me.LabelModel)
        Me.Controls.Add(Me.btnOK)
        Me.Name = "frmEditCalInfo"
        Me.Text = "frmEditCalInfo"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents LabelModel As System.Windows.Forms.Label
    Friend WithEvents LabelSN As System.Windows.Forms.Label
    Friend WithEvents LabelCustName As System.Windows.Forms.Label
    Friend WithEvents LabelRendalorRef As System.Windows.Forms.Label
    Friend WithEvents LabelCalStat As System.Windows.Forms.Label
    Friend WithEvents LabelCalStart As System.Windows.Forms.Label
    Friend WithEvents LabelNotes As System.Windows.Forms.Label
    Friend WithEvents txtCustName As System.Windows.Forms.TextBox
    Friend WithEvents txtRendalorRef As System.Windows.Forms.TextBox
    Friend WithEvents txtNotes As System.Windows.Forms.TextBox
    Friend WithEvents txtModel As System.Windows.Forms.TextBox
    Friend WithEvents txtSerNum As System.Windows.Forms.TextBox
    Friend WithEvents txtCalStat As System.Windows.Forms.TextBox
    Friend WithEvents txtCalDate As System.Windows.Forms.TextBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button

End Class
