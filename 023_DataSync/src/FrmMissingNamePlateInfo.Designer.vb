<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMissingNamePlateInfo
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
        Me.mainSC = New System.Windows.Forms.SplitContainer()
        Me.cancelBtn = New System.Windows.Forms.Button()
        Me.okBtn = New System.Windows.Forms.Button()
        CType(Me.mainSC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mainSC.Panel2.SuspendLayout()
        Me.mainSC.SuspendLayout()
        Me.SuspendLayout()
        '
        'mainSC
        '
        Me.mainSC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mainSC.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.mainSC.IsSplitterFixed = True
        Me.mainSC.Location = New System.Drawing.Point(0, 0)
        Me.mainSC.Name = "mainSC"
        Me.mainSC.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'mainSC.Panel1
        '
        Me.mainSC.Panel1.AutoScroll = True
        Me.mainSC.Panel1.BackColor = System.Drawing.SystemColors.ControlLight
        '
        'mainSC.Panel2
        '
        Me.mainSC.Panel2.Controls.Add(Me.cancelBtn)
        Me.mainSC.Panel2.Controls.Add(Me.okBtn)
        Me.mainSC.Size = New System.Drawing.Size(448, 412)
        Me.mainSC.SplitterDistance = 334
        Me.mainSC.TabIndex = 0
        '
        'cancelBtn
        '
        Me.cancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cancelBtn.Location = New System.Drawing.Point(255, 12)
        Me.cancelBtn.Name = "cancelBtn"
        Me.cancelBtn.Size = New System.Drawing.Size(98, 50)
        Me.cancelBtn.TabIndex = 1
        Me.cancelBtn.Text = "Cancel"
        Me.cancelBtn.UseVisualStyleBackColor = True
        '
        'okBtn
        '
        Me.okBtn.Location = New System.Drawing.Point(67, 12)
        Me.okBtn.Name = "okBtn"
        Me.okBtn.Size = New System.Drawing.Size(98, 50)
        Me.okBtn.TabIndex = 0
        Me.okBtn.Text = "OK"
        Me.okBtn.UseVisualStyleBackColor = True
        '
        'FrmMissingNamePlateInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(448, 412)
        Me.ControlBox = False
        Me.Controls.Add(Me.mainSC)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "FrmMissingNamePlateInfo"
        Me.Text = "Missing NamePlate Info"
        Me.mainSC.Panel2.ResumeLayout(False)
        CType(Me.mainSC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mainSC.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents mainSC As System.Windows.Forms.SplitContainer
    Friend WithEvents cancelBtn As System.Windows.Forms.Button
    Friend WithEvents okBtn As System.Windows.Forms.Button
End Class
