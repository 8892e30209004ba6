<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LightsForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LightsForm))
        Me.RedOffPictureBox = New System.Windows.Forms.PictureBox()
        Me.YellowOffPictureBox = New System.Windows.Forms.PictureBox()
        Me.GreenOffPictureBox = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GreenOnPictureBox = New System.Windows.Forms.PictureBox()
        Me.YellowOnPictureBox = New System.Windows.Forms.PictureBox()
        Me.RedOnPictureBox = New System.Windows.Forms.PictureBox()
        CType(Me.RedOffPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.YellowOffPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GreenOffPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GreenOnPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.YellowOnPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RedOnPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RedOffPictureBox
        '
        Me.RedOffPictureBox.Image = CType(resources.GetObject("RedOffPictureBox.Image"), System.Drawing.Image)
        Me.RedOffPictureBox.Location = New System.Drawing.Point(140, 30)
        Me.RedOffPictureBox.Name = "RedOffPictureBox"
        Me.RedOffPictureBox.Size = New System.Drawing.Size(31, 31)
        Me.RedOffPictureBox.TabIndex = 0
        Me.RedOffPictureBox.TabStop = False
        '
        'YellowOffPictureBox
        '
        Me.YellowOffPictureBox.Image = CType(resources.GetObject("YellowOffPictureBox.Image"), System.Drawing.Image)
        Me.YellowOffPictureBox.Location = New System.Drawing.Point(140, 67)
        Me.YellowOffPictureBox.Name = "YellowOffPictureBox"
        Me.YellowOffPictureBox.Size = New System.Drawing.Size(31, 31)
        Me.YellowOffPictureBox.TabIndex = 1
        Me.YellowOffPictureBox.TabStop = False
        '
        'GreenOffPictureBox
        '
        Me.GreenOffPictureBox.Image = CType(resources.GetObject("GreenOffPictureBox.Image"), System.Drawing.Image)
        Me.GreenOffPictureBox.Location = New System.Drawing.Point(140, 104)
        Me.GreenOffPictureBox.Name = "GreenOffPictureBox"
        Me.GreenOffPictureBox.Size = New System.Drawing.Size(31, 31)
        Me.GreenOffPictureBox.TabIndex = 2
        Me.GreenOffPictureBox.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(28, 39)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(76, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Error Detected"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(28, 76)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(83, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Needs Attention"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(28, 113)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(104, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Completed Test Run"
        '
        'GreenOnPictureBox
        '
        Me.GreenOnPictureBox.Image = CType(resources.GetObject("GreenOnPictureBox.Image"), System.Drawing.Image)
        Me.GreenOnPictureBox.Location = New System.Drawing.Point(140, 104)
        Me.GreenOnPictureBox.Name = "GreenOnPictureBox"
        Me.GreenOnPictureBox.Size = New System.Drawing.Size(31, 31)
        Me.GreenOnPictureBox.TabIndex = 8
        Me.GreenOnPictureBox.TabStop = False
        Me.GreenOnPictureBox.Visible = False
        '
        'YellowOnPictureBox
        '
        Me.YellowOnPictureBox.Image = CType(resources.GetObject("YellowOnPictureBox.Image"), System.Drawing.Image)
        Me.YellowOnPictureBox.Location = New System.Drawing.Point(140, 67)
        Me.YellowOnPictureBox.Name = "YellowOnPictureBox"
        Me.YellowOnPictureBox.Size = New System.Drawing.Size(31, 31)
        Me.YellowOnPictureBox.TabIndex = 7
        Me.YellowOnPictureBox.TabStop = False
        Me.YellowOnPictureBox.Visible = False
        '
        'RedOnPictureBox
        '
        Me.RedOnPictureBox.Image = CType(resources.GetObject("RedOnPictureBox.Image"), System.Drawing.Image)
        Me.RedOnPictureBox.Location = New System.Drawing.Point(140, 30)
        Me.RedOnPictureBox.Name = "RedOnPictureBox"
        Me.RedOnPictureBox.Size = New System.Drawing.Size(31, 31)
        Me.RedOnPictureBox.TabIndex = 6
        Me.RedOnPictureBox.TabStop = False
        Me.RedOnPictureBox.Visible = False
        '
        'LightsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(196, 179)
        Me.Controls.Add(Me.GreenOnPictureBox)
        Me.Controls.Add(Me.YellowOnPictureBox)
        Me.Controls.Add(Me.RedOnPictureBox)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GreenOffPictureBox)
        Me.Controls.Add(Me.YellowOffPictureBox)
        Me.Controls.Add(Me.RedOffPictureBox)
        Me.Name = "LightsForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Control Lights"
        CType(Me.RedOffPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.YellowOffPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GreenOffPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GreenOnPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.YellowOnPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RedOnPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents RedOffPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents YellowOffPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents GreenOffPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GreenOnPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents YellowOnPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents RedOnPictureBox As System.Windows.Forms.PictureBox
End Class
