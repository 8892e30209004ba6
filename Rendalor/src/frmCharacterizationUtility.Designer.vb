<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCharacterizationUtility
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lstAssets = New System.Windows.Forms.ListBox()
        Me.GroupBox = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnCharacterize = New System.Windows.Forms.Button()
        Me.btnViewData = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.DesignStatusStrip = New System.Windows.Forms.StatusStrip()
        Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.btnAbort = New System.Windows.Forms.Button()
        Me.GroupBox.SuspendLayout()
        Me.DesignStatusStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstAssets
        '
        Me.lstAssets.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstAssets.FormattingEnabled = True
        Me.lstAssets.Location = New System.Drawing.Point(3, 16)
        Me.lstAssets.Name = "lstAssets"
        Me.lstAssets.Size = New System.Drawing.Size(140, 160)
        Me.lstAssets.TabIndex = 0
        '
        'GroupBox
        '
        Me.GroupBox.Controls.Add(Me.lstAssets)
        Me.GroupBox.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox.Name = "GroupBox"
        Me.GroupBox.Size = New System.Drawing.Size(146, 179)
        Me.GroupBox.TabIndex = 1
        Me.GroupBox.TabStop = False
        Me.GroupBox.Text = "Local Assets"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(164, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(76, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Asset Number:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(164, 54)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(92, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Model Number:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(164, 80)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(141, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Date Characterized:  --/--/----"
        '
        'btnCharacterize
        '
        Me.btnCharacterize.Enabled = False
        Me.btnCharacterize.Location = New System.Drawing.Point(186, 119)
        Me.btnCharacterize.Name = "btnCharacterize"
        Me.btnCharacterize.Size = New System.Drawing.Size(132, 28)
        Me.btnCharacterize.TabIndex = 5
        Me.btnCharacterize.Text = "Characterize"
        Me.btnCharacterize.UseVisualStyleBackColor = True
        '
        'btnViewData
        '
        Me.btnViewData.Enabled = False
        Me.btnViewData.Location = New System.Drawing.Point(167, 168)
        Me.btnViewData.Name = "btnViewData"
        Me.btnViewData.Size = New System.Drawing.Size(75, 23)
        Me.btnViewData.TabIndex = 6
        Me.btnViewData.Text = "View Data"
        Me.btnViewData.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(262, 168)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Close"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'DesignStatusStrip
        '
        Me.DesignStatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel, Me.ProgressBar})
        Me.DesignStatusStrip.Location = New System.Drawing.Point(0, 199)
        Me.DesignStatusStrip.Name = "DesignStatusStrip"
        Me.DesignStatusStrip.Size = New System.Drawing.Size(348, 22)
        Me.DesignStatusStrip.SizingGrip = False
        Me.DesignStatusStrip.TabIndex = 9
        Me.DesignStatusStrip.Text = "StatusStrip"
        '
        'StatusLabel
        '
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(333, 17)
        Me.StatusLabel.Spring = True
        Me.StatusLabel.Text = "Design Utility"
        Me.StatusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ProgressBar
        '
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(150, 16)
        Me.ProgressBar.Visible = False
        '
        'btnAbort
        '
        Me.btnAbort.Location = New System.Drawing.Point(214, 146)
        Me.btnAbort.Name = "btnAbort"
        Me.btnAbort.Size = New System.Drawing.Size(75, 23)
        Me.btnAbort.TabIndex = 10
        Me.btnAbort.Text = "Abort"
        Me.btnAbort.UseVisualStyleBackColor = True
        Me.btnAbort.Visible = False
        '
        'frmCharacterizationUtility
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(348, 221)
        Me.Controls.Add(Me.btnAbort)
        Me.Controls.Add(Me.DesignStatusStrip)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnViewData)
        Me.Controls.Add(Me.btnCharacterize)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCharacterizationUtility"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Characterization Utility"
        Me.GroupBox.ResumeLayout(False)
        Me.DesignStatusStrip.ResumeLayout(False)
        Me.DesignStatusStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstAssets As System.Windows.Forms.ListBox
    Friend WithEvents GroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnCharacterize As System.Windows.Forms.Button
    Friend WithEvents btnViewData As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents DesignStatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents StatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ProgressBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents btnAbort As System.Windows.Forms.Button
End Class
