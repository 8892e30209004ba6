<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectEquipment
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
        Me.SplitContainerEquipment = New System.Windows.Forms.SplitContainer
        Me.lblCount = New System.Windows.Forms.Label
        Me.grpExtraAssets = New System.Windows.Forms.GroupBox
        Me.lblRequired = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lblDUT = New System.Windows.Forms.Label
        Me.btnAccept = New System.Windows.Forms.Button
        CType(Me.SplitContainerEquipment, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerEquipment.Panel1.SuspendLayout()
        Me.SplitContainerEquipment.Panel2.SuspendLayout()
        Me.SplitContainerEquipment.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainerEquipment
        '
        Me.SplitContainerEquipment.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerEquipment.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainerEquipment.IsSplitterFixed = True
        Me.SplitContainerEquipment.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainerEquipment.Name = "SplitContainerEquipment"
        Me.SplitContainerEquipment.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainerEquipment.Panel1
        '
        Me.SplitContainerEquipment.Panel1.Controls.Add(Me.lblCount)
        Me.SplitContainerEquipment.Panel1.Controls.Add(Me.grpExtraAssets)
        Me.SplitContainerEquipment.Panel1.Controls.Add(Me.lblRequired)
        '
        'SplitContainerEquipment.Panel2
        '
        Me.SplitContainerEquipment.Panel2.Controls.Add(Me.btnCancel)
        Me.SplitContainerEquipment.Panel2.Controls.Add(Me.lblDUT)
        Me.SplitContainerEquipment.Panel2.Controls.Add(Me.btnAccept)
        Me.SplitContainerEquipment.Size = New System.Drawing.Size(417, 120)
        Me.SplitContainerEquipment.SplitterDistance = 74
        Me.SplitContainerEquipment.TabIndex = 0
        '
        'lblCount
        '
        Me.lblCount.AutoSize = True
        Me.lblCount.Location = New System.Drawing.Point(376, 12)
        Me.lblCount.Name = "lblCount"
        Me.lblCount.Size = New System.Drawing.Size(35, 13)
        Me.lblCount.TabIndex = 2
        Me.lblCount.Text = "Count"
        '
        'grpExtraAssets
        '
        Me.grpExtraAssets.Location = New System.Drawing.Point(139, 12)
        Me.grpExtraAssets.Name = "grpExtraAssets"
        Me.grpExtraAssets.Size = New System.Drawing.Size(231, 58)
        Me.grpExtraAssets.TabIndex = 0
        Me.grpExtraAssets.TabStop = False
        Me.grpExtraAssets.Text = "Select Equipment to be Used"
        '
        'lblRequired
        '
        Me.lblRequired.AutoSize = True
        Me.lblRequired.Location = New System.Drawing.Point(12, 12)
        Me.lblRequired.Name = "lblRequired"
        Me.lblRequired.Size = New System.Drawing.Size(103, 13)
        Me.lblRequired.TabIndex = 1
        Me.lblRequired.Text = "Required Equipment"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(329, 7)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(76, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblDUT
        '
        Me.lblDUT.AutoSize = True
        Me.lblDUT.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDUT.Location = New System.Drawing.Point(12, 12)
        Me.lblDUT.Name = "lblDUT"
        Me.lblDUT.Size = New System.Drawing.Size(0, 13)
        Me.lblDUT.TabIndex = 1
        '
        'btnAccept
        '
        Me.btnAccept.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAccept.Location = New System.Drawing.Point(247, 7)
        Me.btnAccept.Name = "btnAccept"
        Me.btnAccept.Size = New System.Drawing.Size(76, 23)
        Me.btnAccept.TabIndex = 0
        Me.btnAccept.Text = "OK"
        Me.btnAccept.UseVisualStyleBackColor = True
        '
        'frmSelectEquipment
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(417, 120)
        Me.Controls.Add(Me.SplitContainerEquipment)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSelectEquipment"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select Test Equipment/Component"
        Me.TopMost = True
        Me.SplitContainerEquipment.Panel1.ResumeLayout(False)
        Me.SplitContainerEquipment.Panel1.PerformLayout()
        Me.SplitContainerEquipment.Panel2.ResumeLayout(False)
        Me.SplitContainerEquipment.Panel2.PerformLayout()
        CType(Me.SplitContainerEquipment, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerEquipment.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainerEquipment As System.Windows.Forms.SplitContainer
    Friend WithEvents btnAccept As System.Windows.Forms.Button
    Friend WithEvents grpExtraAssets As System.Windows.Forms.GroupBox
    Friend WithEvents lblRequired As System.Windows.Forms.Label
    Friend WithEvents lblDUT As System.Windows.Forms.Label
    Friend WithEvents lblCount As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button

End Class
