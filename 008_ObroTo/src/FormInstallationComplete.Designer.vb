<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormInstallationComplete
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PanelChild = New System.Windows.Forms.Panel()
        Me.headerLabel = New System.Windows.Forms.Label()
        Me.messageLabel = New System.Windows.Forms.Label()
        Me.PanelChild.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelChild
        '
        Me.PanelChild.BackColor = System.Drawing.Color.White
        Me.PanelChild.Controls.Add(Me.messageLabel)
        Me.PanelChild.Controls.Add(Me.headerLabel)
        Me.PanelChild.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelChild.Location = New System.Drawing.Point(0, 0)
        Me.PanelChild.Name = "PanelChild"
        Me.PanelChild.Size = New System.Drawing.Size(582, 285)
        Me.PanelChild.TabIndex = 0
        '
        'headerLabel
        '
        Me.headerLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.headerLabel.Location = New System.Drawing.Point(12, 28)
        Me.headerLabel.Name = "headerLabel"
        Me.headerLabel.Size = New System.Drawing.Size(558, 24)
        Me.headerLabel.TabIndex = 0
        Me.headerLabel.Text = "The installation is complete."
        '
        'messageLabel
        '
        Me.messageLabel.Location = New System.Drawing.Point(12, 64)
        Me.messageLabel.Name = "messageLabel"
        Me.messageLabel.Size = New System.Drawing.Size(558, 188)
        Me.messageLabel.TabIndex = 1
        '
        'FormInstallationComplete
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(582, 285)
        Me.Controls.Add(Me.PanelChild)
        Me.Name = "FormInstallationComplete"
        Me.Text = "FormInstallationComplete"
        Me.PanelChild.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents PanelChild As System.Windows.Forms.Panel
    Friend WithEvents headerLabel As System.Windows.Forms.Label
    Public WithEvents messageLabel As System.Windows.Forms.Label
End Class
