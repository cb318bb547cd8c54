<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormInstallations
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
        Me.advancedCB = New System.Windows.Forms.CheckBox()
        Me.infoLabel = New System.Windows.Forms.Label()
        Me.installButton = New System.Windows.Forms.Button()
        Me.installationsCLB = New System.Windows.Forms.CheckedListBox()
        Me.PanelChild.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelChild
        '
        Me.PanelChild.BackColor = System.Drawing.Color.White
        Me.PanelChild.Controls.Add(Me.advancedCB)
        Me.PanelChild.Controls.Add(Me.infoLabel)
        Me.PanelChild.Controls.Add(Me.installButton)
        Me.PanelChild.Controls.Add(Me.installationsCLB)
        Me.PanelChild.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelChild.Location = New System.Drawing.Point(0, 0)
        Me.PanelChild.Name = "PanelChild"
        Me.PanelChild.Size = New System.Drawing.Size(582, 245)
        Me.PanelChild.TabIndex = 0
        '
        'advancedCB
        '
        Me.advancedCB.AutoSize = True
        Me.advancedCB.Location = New System.Drawing.Point(398, 137)
        Me.advancedCB.Name = "advancedCB"
        Me.advancedCB.Size = New System.Drawing.Size(138, 17)
        Me.advancedCB.TabIndex = 3
        Me.advancedCB.Text = "SQL Advanced Options"
        Me.advancedCB.UseVisualStyleBackColor = True
        '
        'infoLabel
        '
        Me.infoLabel.Location = New System.Drawing.Point(400, 12)
        Me.infoLabel.Name = "infoLabel"
        Me.infoLabel.Size = New System.Drawing.Size(170, 125)
        Me.infoLabel.TabIndex = 2
        Me.infoLabel.Text = "Label1"
        '
        'installButton
        '
        Me.installButton.BackColor = System.Drawing.Color.WhiteSmoke
        Me.installButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.installButton.Location = New System.Drawing.Point(398, 160)
        Me.installButton.Name = "installButton"
        Me.installButton.Size = New System.Drawing.Size(172, 36)
        Me.installButton.TabIndex = 1
        Me.installButton.Text = "Click here to Install Components"
        Me.installButton.UseVisualStyleBackColor = False
        '
        'installationsCLB
        '
        Me.installationsCLB.FormattingEnabled = True
        Me.installationsCLB.Location = New System.Drawing.Point(12, 12)
        Me.installationsCLB.Name = "installationsCLB"
        Me.installationsCLB.Size = New System.Drawing.Size(380, 184)
        Me.installationsCLB.TabIndex = 0
        '
        'FormInstallations
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(582, 245)
        Me.Controls.Add(Me.PanelChild)
        Me.Name = "FormInstallations"
        Me.Text = "FormInstallations"
        Me.PanelChild.ResumeLayout(False)
        Me.PanelChild.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents installationsCLB As System.Windows.Forms.CheckedListBox
    Friend WithEvents installButton As System.Windows.Forms.Button
    Public WithEvents PanelChild As System.Windows.Forms.Panel
    Public WithEvents infoLabel As System.Windows.Forms.Label
    Friend WithEvents advancedCB As System.Windows.Forms.CheckBox
End Class
