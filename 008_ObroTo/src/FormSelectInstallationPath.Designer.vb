<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSelectInstallationPath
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
        Me.installationPathTB = New System.Windows.Forms.TextBox()
        Me.pathSelectButton = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.headerLabel = New System.Windows.Forms.Label()
        Me.PanelChild = New System.Windows.Forms.Panel()
        Me.virtualNameTB = New System.Windows.Forms.TextBox()
        Me.virtualNameLB = New System.Windows.Forms.Label()
        Me.PanelChild.SuspendLayout()
        Me.SuspendLayout()
        '
        'installationPathTB
        '
        Me.installationPathTB.Location = New System.Drawing.Point(11, 110)
        Me.installationPathTB.Name = "installationPathTB"
        Me.installationPathTB.Size = New System.Drawing.Size(408, 20)
        Me.installationPathTB.TabIndex = 0
        '
        'pathSelectButton
        '
        Me.pathSelectButton.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pathSelectButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.pathSelectButton.Location = New System.Drawing.Point(425, 108)
        Me.pathSelectButton.Name = "pathSelectButton"
        Me.pathSelectButton.Size = New System.Drawing.Size(29, 22)
        Me.pathSelectButton.TabIndex = 1
        Me.pathSelectButton.Text = "..."
        Me.pathSelectButton.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 94)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(156, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "BelmeMex Corporation Folder Path :"
        '
        'headerLabel
        '
        Me.headerLabel.AutoSize = True
        Me.headerLabel.Location = New System.Drawing.Point(8, 23)
        Me.headerLabel.Name = "headerLabel"
        Me.headerLabel.Size = New System.Drawing.Size(40, 13)
        Me.headerLabel.TabIndex = 5
        Me.headerLabel.Text = "Status:"
        '
        'PanelChild
        '
        Me.PanelChild.BackColor = System.Drawing.Color.White
        Me.PanelChild.Controls.Add(Me.virtualNameTB)
        Me.PanelChild.Controls.Add(Me.virtualNameLB)
        Me.PanelChild.Controls.Add(Me.headerLabel)
        Me.PanelChild.Controls.Add(Me.installationPathTB)
        Me.PanelChild.Controls.Add(Me.Label1)
        Me.PanelChild.Controls.Add(Me.pathSelectButton)
        Me.PanelChild.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelChild.Location = New System.Drawing.Point(0, 0)
        Me.PanelChild.Name = "PanelChild"
        Me.PanelChild.Size = New System.Drawing.Size(482, 195)
        Me.PanelChild.TabIndex = 6
        '
        'virtualNameTB
        '
        Me.virtualNameTB.Location = New System.Drawing.Point(11, 158)
        Me.virtualNameTB.Name = "virtualNameTB"
        Me.virtualNameTB.Size = New System.Drawing.Size(408, 20)
        Me.virtualNameTB.TabIndex = 6
        Me.virtualNameTB.Visible = False
        '
        'virtualNameLB
        '
        Me.virtualNameLB.AutoSize = True
        Me.virtualNameLB.Location = New System.Drawing.Point(8, 142)
        Me.virtualNameLB.Name = "virtualNameLB"
        Me.virtualNameLB.Size = New System.Drawing.Size(115, 13)
        Me.virtualNameLB.TabIndex = 7
        Me.virtualNameLB.Text = "Virtual Directory Name:"
        Me.virtualNameLB.Visible = False
        '
        'FormSelectInstallationPath
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(482, 195)
        Me.ControlBox = False
        Me.Controls.Add(Me.PanelChild)
        Me.Name = "FormSelectInstallationPath"
        Me.Text = "FormSelectInstallationPath"
        Me.PanelChild.ResumeLayout(False)
        Me.PanelChild.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents installationPathTB As System.Windows.Forms.TextBox
    Friend WithEvents pathSelectButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents PanelChild As System.Windows.Forms.Panel
    Public WithEvents headerLabel As System.Windows.Forms.Label
    Friend WithEvents virtualNameTB As System.Windows.Forms.TextBox
    Friend WithEvents virtualNameLB As System.Windows.Forms.Label
End Class
