Namespace belmemex.accountmanager
Partial Class formWindowsAccountManager
    Inherits clsAccountManagerUtil

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(formWindowsAccountManager))
        Me.mainSC = New System.Windows.Forms.SplitContainer()
        Me.topSC = New System.Windows.Forms.SplitContainer()
        Me.selectAllCB = New System.Windows.Forms.CheckBox()
        Me.searchDomainBtn = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.groupSearchRB = New System.Windows.Forms.RadioButton()
        Me.userSearchRB = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.domainSearchTB = New System.Windows.Forms.TextBox()
        Me.contentSC = New System.Windows.Forms.SplitContainer()
        Me.accountsCLB = New System.Windows.Forms.CheckedListBox()
        Me.assignToGroupCB = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.statusLabel = New System.Windows.Forms.Label()
        Me.cancelBtn = New System.Windows.Forms.Button()
        Me.importBtn = New System.Windows.Forms.Button()
        CType(Me.mainSC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mainSC.Panel1.SuspendLayout()
        Me.mainSC.Panel2.SuspendLayout()
        Me.mainSC.SuspendLayout()
        CType(Me.topSC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.topSC.Panel1.SuspendLayout()
        Me.topSC.Panel2.SuspendLayout()
        Me.topSC.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.contentSC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.contentSC.Panel1.SuspendLayout()
        Me.contentSC.Panel2.SuspendLayout()
        Me.contentSC.SuspendLayout()
        Me.SuspendLayout()
        '
        'mainSC
        '
        resources.ApplyResources(Me.mainSC, "mainSC")
        Me.mainSC.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.mainSC.Name = "mainSC"
        '
        'mainSC.Panel1
        '
        Me.mainSC.Panel1.Controls.Add(Me.topSC)
        '
        'mainSC.Panel2
        '
        Me.mainSC.Panel2.Controls.Add(Me.statusLabel)
        Me.mainSC.Panel2.Controls.Add(Me.cancelBtn)
        Me.mainSC.Panel2.Controls.Add(Me.importBtn)
        '
        'topSC
        '
        resources.ApplyResources(Me.topSC, "topSC")
        Me.topSC.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.topSC.Name = "topSC"
        '
        'topSC.Panel1
        '
        Me.topSC.Panel1.Controls.Add(Me.selectAllCB)
        Me.topSC.Panel1.Controls.Add(Me.searchDomainBtn)
        Me.topSC.Panel1.Controls.Add(Me.GroupBox1)
        Me.topSC.Panel1.Controls.Add(Me.Label1)
        Me.topSC.Panel1.Controls.Add(Me.domainSearchTB)
        '
        'topSC.Panel2
        '
        Me.topSC.Panel2.Controls.Add(Me.contentSC)
        '
        'selectAllCB
        '
        resources.ApplyResources(Me.selectAllCB, "selectAllCB")
        Me.selectAllCB.Name = "selectAllCB"
        Me.selectAllCB.UseVisualStyleBackColor = True
        '
        'searchDomainBtn
        '
        resources.ApplyResources(Me.searchDomainBtn, "searchDomainBtn")
        Me.searchDomainBtn.Name = "searchDomainBtn"
        Me.searchDomainBtn.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.groupSearchRB)
        Me.GroupBox1.Controls.Add(Me.userSearchRB)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'groupSearchRB
        '
        resources.ApplyResources(Me.groupSearchRB, "groupSearchRB")
        Me.groupSearchRB.Name = "groupSearchRB"
        Me.groupSearchRB.UseVisualStyleBackColor = True
        '
        'userSearchRB
        '
        resources.ApplyResources(Me.userSearchRB, "userSearchRB")
        Me.userSearchRB.Checked = True
        Me.userSearchRB.Name = "userSearchRB"
        Me.userSearchRB.TabStop = True
        Me.userSearchRB.UseVisualStyleBackColor = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'domainSearchTB
        '
        resources.ApplyResources(Me.domainSearchTB, "domainSearchTB")
        Me.domainSearchTB.Name = "domainSearchTB"
        '
        'contentSC
        '
        resources.ApplyResources(Me.contentSC, "contentSC")
        Me.contentSC.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.contentSC.Name = "contentSC"
        '
        'contentSC.Panel1
        '
        Me.contentSC.Panel1.Controls.Add(Me.accountsCLB)
        '
        'contentSC.Panel2
        '
        Me.contentSC.Panel2.Controls.Add(Me.assignToGroupCB)
        Me.contentSC.Panel2.Controls.Add(Me.Label2)
        '
        'accountsCLB
        '
        resources.ApplyResources(Me.accountsCLB, "accountsCLB")
        Me.accountsCLB.FormattingEnabled = True
        Me.accountsCLB.Name = "accountsCLB"
        '
        'assignToGroupCB
        '
        Me.assignToGroupCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.assignToGroupCB.FormattingEnabled = True
        resources.ApplyResources(Me.assignToGroupCB, "assignToGroupCB")
        Me.assignToGroupCB.Name = "assignToGroupCB"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'statusLabel
        '
        resources.ApplyResources(Me.statusLabel, "statusLabel")
        Me.statusLabel.Name = "statusLabel"
        '
        'cancelBtn
        '
        resources.ApplyResources(Me.cancelBtn, "cancelBtn")
        Me.cancelBtn.Name = "cancelBtn"
        Me.cancelBtn.UseVisualStyleBackColor = True
        '
        'importBtn
        '
        resources.ApplyResources(Me.importBtn, "importBtn")
        Me.importBtn.Name = "importBtn"
        Me.importBtn.UseVisualStyleBackColor = True
        '
        'formWindowsAccountManager
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.mainSC)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "formWindowsAccountManager"
        Me.mainSC.Panel1.ResumeLayout(False)
        Me.mainSC.Panel2.ResumeLayout(False)
        Me.mainSC.Panel2.PerformLayout()
        CType(Me.mainSC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mainSC.ResumeLayout(False)
        Me.topSC.Panel1.ResumeLayout(False)
        Me.topSC.Panel1.PerformLayout()
        Me.topSC.Panel2.ResumeLayout(False)
        CType(Me.topSC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.topSC.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.contentSC.Panel1.ResumeLayout(False)
        Me.contentSC.Panel2.ResumeLayout(False)
        Me.contentSC.Panel2.PerformLayout()
        CType(Me.contentSC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.contentSC.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents mainSC As System.Windows.Forms.SplitContainer
    Friend WithEvents cancelBtn As System.Windows.Forms.Button
    Friend WithEvents importBtn As System.Windows.Forms.Button
    Friend WithEvents windowsAccountLB As System.Windows.Forms.ListBox
    Friend WithEvents accountsCLB As System.Windows.Forms.CheckedListBox
    Friend WithEvents statusLabel As System.Windows.Forms.Label
    Friend WithEvents topSC As System.Windows.Forms.SplitContainer
    Friend WithEvents searchDomainBtn As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents groupSearchRB As System.Windows.Forms.RadioButton
    Friend WithEvents userSearchRB As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents domainSearchTB As System.Windows.Forms.TextBox
    Friend WithEvents selectAllCB As System.Windows.Forms.CheckBox
    Friend WithEvents contentSC As System.Windows.Forms.SplitContainer
    Friend WithEvents assignToGroupCB As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
End Namespace
