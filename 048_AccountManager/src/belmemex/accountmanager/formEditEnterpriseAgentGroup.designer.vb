Namespace belmemex.accountmanager
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formEditEnterpriseAgentGroup
    Inherits clsAccountManagerUtil

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified in the Windows Form Designer.  
    'Do not modify it in the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.mainSC = New System.Windows.Forms.SplitContainer()
        Me.mainTC = New System.Windows.Forms.TabControl()
        Me.detailsTP = New System.Windows.Forms.TabPage()
        Me.groupDescriptionLabel = New System.Windows.Forms.Label()
        Me.groupDescriptionTB = New System.Windows.Forms.TextBox()
        Me.groupNameTB = New System.Windows.Forms.TextBox()
        Me.groupNameLabel = New System.Windows.Forms.Label()
        Me.assignmentTP = New System.Windows.Forms.TabPage()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.sitesBtn = New System.Windows.Forms.Button()
        Me.accountsBtn = New System.Windows.Forms.Button()
        Me.groupRightsBtn = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.applyBtn = New System.Windows.Forms.Button()
        Me.cancelBtn = New System.Windows.Forms.Button()
        Me.okBtn = New System.Windows.Forms.Button()
        CType(Me.mainSC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mainSC.Panel1.SuspendLayout()
        Me.mainSC.Panel2.SuspendLayout()
        Me.mainSC.SuspendLayout()
        Me.mainTC.SuspendLayout()
        Me.detailsTP.SuspendLayout()
        Me.assignmentTP.SuspendLayout()
        Me.SuspendLayout()
        '
        'mainSC
        '
        Me.mainSC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mainSC.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.mainSC.IsSplitterFixed = True
        Me.mainSC.Location = New System.Drawing.Point(0, 0)
        Me.mainSC.Name = "mainSC"
        Me.mainSC.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'mainSC.Panel1
        '
        Me.mainSC.Panel1.Controls.Add(Me.mainTC)
        '
        'mainSC.Panel2
        '
        Me.mainSC.Panel2.Controls.Add(Me.applyBtn)
        Me.mainSC.Panel2.Controls.Add(Me.cancelBtn)
        Me.mainSC.Panel2.Controls.Add(Me.okBtn)
        Me.mainSC.Size = New System.Drawing.Size(477, 331)
        Me.mainSC.SplitterDistance = 259
        Me.mainSC.TabIndex = 0
        '
        'mainTC
        '
        Me.mainTC.Controls.Add(Me.detailsTP)
        Me.mainTC.Controls.Add(Me.assignmentTP)
        Me.mainTC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mainTC.Location = New System.Drawing.Point(0, 0)
        Me.mainTC.Name = "mainTC"
        Me.mainTC.SelectedIndex = 0
        Me.mainTC.Size = New System.Drawing.Size(477, 259)
        Me.mainTC.TabIndex = 0
        '
        'detailsTP
        '
        Me.detailsTP.BackColor = System.Drawing.SystemColors.Control
        Me.detailsTP.Controls.Add(Me.groupDescriptionLabel)
        Me.detailsTP.Controls.Add(Me.groupDescriptionTB)
        Me.detailsTP.Controls.Add(Me.groupNameTB)
        Me.detailsTP.Controls.Add(Me.groupNameLabel)
        Me.detailsTP.Location = New System.Drawing.Point(4, 22)
        Me.detailsTP.Name = "detailsTP"
        Me.detailsTP.Padding = New System.Windows.Forms.Padding(3)
        Me.detailsTP.Size = New System.Drawing.Size(469, 233)
        Me.detailsTP.TabIndex = 0
        Me.detailsTP.Text = "Details"
        '
        'groupDescriptionLabel
        '
        Me.groupDescriptionLabel.AutoSize = True
        Me.groupDescriptionLabel.Location = New System.Drawing.Point(14, 79)
        Me.groupDescriptionLabel.Name = "groupDescriptionLabel"
        Me.groupDescriptionLabel.Size = New System.Drawing.Size(60, 13)
        Me.groupDescriptionLabel.TabIndex = 3
        Me.groupDescriptionLabel.Text = "Description"
        '
        'groupDescriptionTB
        '
        Me.groupDescriptionTB.Location = New System.Drawing.Point(17, 105)
        Me.groupDescriptionTB.Multiline = True
        Me.groupDescriptionTB.Name = "groupDescriptionTB"
        Me.groupDescriptionTB.Size = New System.Drawing.Size(405, 112)
        Me.groupDescriptionTB.TabIndex = 2
        '
        'groupNameTB
        '
        Me.groupNameTB.Location = New System.Drawing.Point(17, 42)
        Me.groupNameTB.Name = "groupNameTB"
        Me.groupNameTB.Size = New System.Drawing.Size(208, 20)
        Me.groupNameTB.TabIndex = 1
        '
        'groupNameLabel
        '
        Me.groupNameLabel.AutoSize = True
        Me.groupNameLabel.Location = New System.Drawing.Point(14, 21)
        Me.groupNameLabel.Name = "groupNameLabel"
        Me.groupNameLabel.Size = New System.Drawing.Size(119, 13)
        Me.groupNameLabel.TabIndex = 0
        Me.groupNameLabel.Text = "Group Name (Required)"
        '
        'assignmentTP
        '
        Me.assignmentTP.BackColor = System.Drawing.SystemColors.Control
        Me.assignmentTP.Controls.Add(Me.Label3)
        Me.assignmentTP.Controls.Add(Me.Label2)
        Me.assignmentTP.Controls.Add(Me.sitesBtn)
        Me.assignmentTP.Controls.Add(Me.accountsBtn)
        Me.assignmentTP.Controls.Add(Me.groupRightsBtn)
        Me.assignmentTP.Controls.Add(Me.Label1)
        Me.assignmentTP.Location = New System.Drawing.Point(4, 22)
        Me.assignmentTP.Name = "assignmentTP"
        Me.assignmentTP.Padding = New System.Windows.Forms.Padding(3)
        Me.assignmentTP.Size = New System.Drawing.Size(469, 233)
        Me.assignmentTP.TabIndex = 1
        Me.assignmentTP.Text = "Assignment"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(149, 118)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Label3.Size = New System.Drawing.Size(237, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Select the sites that the group will be assigned to"
        Me.Label3.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(146, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Label2.Size = New System.Drawing.Size(236, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Select the accounts that will belong to this group"
        '
        'sitesBtn
        '
        Me.sitesBtn.Location = New System.Drawing.Point(18, 107)
        Me.sitesBtn.Name = "sitesBtn"
        Me.sitesBtn.Size = New System.Drawing.Size(117, 38)
        Me.sitesBtn.TabIndex = 4
        Me.sitesBtn.Text = "Sites"
        Me.sitesBtn.UseVisualStyleBackColor = True
        Me.sitesBtn.Visible = False
        '
        'accountsBtn
        '
        Me.accountsBtn.Location = New System.Drawing.Point(18, 61)
        Me.accountsBtn.Name = "accountsBtn"
        Me.accountsBtn.Size = New System.Drawing.Size(117, 38)
        Me.accountsBtn.TabIndex = 3
        Me.accountsBtn.Text = "Accounts"
        Me.accountsBtn.UseVisualStyleBackColor = True
        '
        'groupRightsBtn
        '
        Me.groupRightsBtn.Location = New System.Drawing.Point(18, 15)
        Me.groupRightsBtn.Name = "groupRightsBtn"
        Me.groupRightsBtn.Size = New System.Drawing.Size(117, 38)
        Me.groupRightsBtn.TabIndex = 2
        Me.groupRightsBtn.Text = "Group Rights"
        Me.groupRightsBtn.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(146, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(169, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Customize the group's permissioins"
        '
        'applyBtn
        '
        Me.applyBtn.Location = New System.Drawing.Point(260, 24)
        Me.applyBtn.Name = "applyBtn"
        Me.applyBtn.Size = New System.Drawing.Size(94, 23)
        Me.applyBtn.TabIndex = 2
        Me.applyBtn.Text = "Apply"
        Me.applyBtn.UseVisualStyleBackColor = True
        '
        'cancelBtn
        '
        Me.cancelBtn.Location = New System.Drawing.Point(357, 24)
        Me.cancelBtn.Name = "cancelBtn"
        Me.cancelBtn.Size = New System.Drawing.Size(94, 23)
        Me.cancelBtn.TabIndex = 1
        Me.cancelBtn.Text = "Cancel"
        Me.cancelBtn.UseVisualStyleBackColor = True
        '
        'okBtn
        '
        Me.okBtn.Location = New System.Drawing.Point(162, 22)
        Me.okBtn.Name = "okBtn"
        Me.okBtn.Size = New System.Drawing.Size(94, 26)
        Me.okBtn.TabIndex = 0
        Me.okBtn.Text = "OK"
        Me.okBtn.UseVisualStyleBackColor = True
        '
        'formEditEnterpriseAgentGroup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(477, 331)
        Me.Controls.Add(Me.mainSC)
        Me.Name = "formEditEnterpriseAgentGroup"
        Me.Text = "formEditEnterpriseAgentGroup"
        Me.mainSC.Panel1.ResumeLayout(False)
        Me.mainSC.Panel2.ResumeLayout(False)
        CType(Me.mainSC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mainSC.ResumeLayout(False)
        Me.mainTC.ResumeLayout(False)
        Me.detailsTP.ResumeLayout(False)
        Me.detailsTP.PerformLayout()
        Me.assignmentTP.ResumeLayout(False)
        Me.assignmentTP.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents mainSC As System.Windows.Forms.SplitContainer
    Friend WithEvents mainTC As System.Windows.Forms.TabControl
    Friend WithEvents detailsTP As System.Windows.Forms.TabPage
    Friend WithEvents groupNameTB As System.Windows.Forms.TextBox
    Friend WithEvents groupNameLabel As System.Windows.Forms.Label
    Friend WithEvents assignmentTP As System.Windows.Forms.TabPage
    Friend WithEvents okBtn As System.Windows.Forms.Button
    Friend WithEvents applyBtn As System.Windows.Forms.Button
    Friend WithEvents cancelBtn As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents groupRightsBtn As System.Windows.Forms.Button
    Friend WithEvents accountsBtn As System.Windows.Forms.Button
    Friend WithEvents sitesBtn As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents groupDescriptionTB As System.Windows.Forms.TextBox
    Friend WithEvents groupDescriptionLabel As Windows.Forms.Label
End Class
End Namespace
