<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormUpdateProg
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
        Me.PanelChild = New System.Windows.Forms.Panel()
        Me.cancelBtn = New System.Windows.Forms.Button()
        Me.closeButton = New System.Windows.Forms.Button()
        Me.statusLabel = New System.Windows.Forms.Label()
        Me.installationPB = New System.Windows.Forms.ProgressBar()
        Me.PanelChild.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelChild
        '
        Me.PanelChild.BackColor = System.Drawing.Color.White
        Me.PanelChild.Controls.Add(Me.cancelBtn)
        Me.PanelChild.Controls.Add(Me.closeButton)
        Me.PanelChild.Controls.Add(Me.statusLabel)
        Me.PanelChild.Controls.Add(Me.installationPB)
        Me.PanelChild.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelChild.Location = New System.Drawing.Point(0, 0)
        Me.PanelChild.Name = "PanelChild"
        Me.PanelChild.Size = New System.Drawing.Size(388, 146)
        Me.PanelChild.TabIndex = 0
        '
        'cancelBtn
        '
        Me.cancelBtn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cancelBtn.Location = New System.Drawing.Point(296, 96)
        Me.cancelBtn.Name = "cancelBtn"
        Me.cancelBtn.Size = New System.Drawing.Size(75, 40)
        Me.cancelBtn.TabIndex = 3
        Me.cancelBtn.Text = "Cancel"
        Me.cancelBtn.UseVisualStyleBackColor = True
        '
        'closeButton
        '
        Me.closeButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.closeButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.closeButton.Location = New System.Drawing.Point(215, 96)
        Me.closeButton.Name = "closeButton"
        Me.closeButton.Size = New System.Drawing.Size(75, 40)
        Me.closeButton.TabIndex = 2
        Me.closeButton.Text = "Finish"
        Me.closeButton.UseVisualStyleBackColor = True
        '
        'statusLabel
        '
        Me.statusLabel.AutoSize = True
        Me.statusLabel.Location = New System.Drawing.Point(14, 19)
        Me.statusLabel.Name = "statusLabel"
        Me.statusLabel.Size = New System.Drawing.Size(61, 13)
        Me.statusLabel.TabIndex = 1
        Me.statusLabel.Text = "statusLabel"
        '
        'installationPB
        '
        Me.installationPB.ForeColor = System.Drawing.Color.Green
        Me.installationPB.Location = New System.Drawing.Point(14, 67)
        Me.installationPB.Name = "installationPB"
        Me.installationPB.Size = New System.Drawing.Size(357, 23)
        Me.installationPB.TabIndex = 0
        '
        'FormUpdateProg
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(388, 146)
        Me.ControlBox = False
        Me.Controls.Add(Me.PanelChild)
        Me.Name = "FormUpdateProg"
        Me.Text = "FormUpdateProg"
        Me.PanelChild.ResumeLayout(False)
        Me.PanelChild.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelChild As System.Windows.Forms.Panel
    Friend WithEvents closeButton As System.Windows.Forms.Button
    Friend WithEvents statusLabel As System.Windows.Forms.Label
    Friend WithEvents installationPB As System.Windows.Forms.ProgressBar
    Friend WithEvents cancelBtn As System.Windows.Forms.Button
End Class
