Namespace belmemex.assetmanager
Partial Class FormEACSiteManager
    Inherits Global.belmemex.util.BelmemexForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormEACSiteManager))
        Me.eacTV = New System.Windows.Forms.TreeView()
        Me.treeEACMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.EditEACToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.PingEACToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.RemoveEACToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.DeleteEACToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.treeSiteMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddEACToSiteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.RefreshToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.treeEAMMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.EditEAMToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveEAMToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveDuplicateEAMToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetEAMToNormalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mainSC = New System.Windows.Forms.SplitContainer()
        Me.infoSC = New System.Windows.Forms.SplitContainer()
        Me.controllerSerialTB = New System.Windows.Forms.TextBox()
        Me.controllerSerialLabel = New System.Windows.Forms.Label()
        Me.multiModeTB = New System.Windows.Forms.TextBox()
        Me.belmemexEyeModeLabel = New System.Windows.Forms.Label()
        Me.refreshEACTreeBtn = New System.Windows.Forms.Button()
        Me.enableAutoRefreshCB = New System.Windows.Forms.CheckBox()
        Me.gmtlastContactDiffAlertLabel = New System.Windows.Forms.Label()
        Me.eacTaskFilterGB = New System.Windows.Forms.GroupBox()
        Me.taskFilterRBLastDays = New System.Windows.Forms.RadioButton()
        Me.refreshTaskBtn = New System.Windows.Forms.Button()
        Me.taskFilterRBIncompleteOnly = New System.Windows.Forms.RadioButton()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.eacTaskListDaysFilterCB = New System.Windows.Forms.ComboBox()
        Me.dgvInfoLabel = New System.Windows.Forms.Label()
        Me.selectionTypeTB = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ipFilterTB = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.gmtLastContactedTB = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.guidTB = New System.Windows.Forms.TextBox()
        Me.nameTB = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SCMDGV = New System.Windows.Forms.DataGridView()
        Me.taskDGVMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.treeSegmentMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.GoToSegmentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RestartControllerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearLocalDatabaseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.treeEACMenu.SuspendLayout()
        Me.treeSiteMenu.SuspendLayout()
        Me.treeEAMMenu.SuspendLayout()
        CType(Me.mainSC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mainSC.Panel1.SuspendLayout()
        Me.mainSC.Panel2.SuspendLayout()
        Me.mainSC.SuspendLayout()
        CType(Me.infoSC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.infoSC.Panel1.SuspendLayout()
        Me.infoSC.Panel2.SuspendLayout()
        Me.infoSC.SuspendLayout()
        Me.eacTaskFilterGB.SuspendLayout()
        CType(Me.SCMDGV, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.taskDGVMenu.SuspendLayout()
        Me.treeSegmentMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'eacTV
        '
        resources.ApplyResources(Me.eacTV, "eacTV")
        Me.eacTV.Name = "eacTV"
        '
        'treeEACMenu
        '
        Me.treeEACMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditEACToolStripMenuItem, Me.ToolStripSeparator1, Me.PingEACToolStripMenuItem, Me.ToolStripSeparator3, Me.RemoveEACToolStripMenuItem, Me.ToolStripSeparator2, Me.DeleteEACToolStripMenuItem, Me.ToolStripSeparator5, Me.RestartControllerToolStripMenuItem, Me.ToolStripSeparator6, Me.ClearLocalDatabaseToolStripMenuItem})
        Me.treeEACMenu.Name = "treeEACMenu"
        resources.ApplyResources(Me.treeEACMenu, "treeEACMenu")
        '
        'EditEACToolStripMenuItem
        '
        Me.EditEACToolStripMenuItem.Name = "EditEACToolStripMenuItem"
        resources.ApplyResources(Me.EditEACToolStripMenuItem, "EditEACToolStripMenuItem")
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'PingEACToolStripMenuItem
        '
        Me.PingEACToolStripMenuItem.Name = "PingEACToolStripMenuItem"
        resources.ApplyResources(Me.PingEACToolStripMenuItem, "PingEACToolStripMenuItem")
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        resources.ApplyResources(Me.ToolStripSeparator3, "ToolStripSeparator3")
        '
        'RemoveEACToolStripMenuItem
        '
        Me.RemoveEACToolStripMenuItem.Name = "RemoveEACToolStripMenuItem"
        resources.ApplyResources(Me.RemoveEACToolStripMenuItem, "RemoveEACToolStripMenuItem")
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        '
        'DeleteEACToolStripMenuItem
        '
        Me.DeleteEACToolStripMenuItem.Name = "DeleteEACToolStripMenuItem"
        resources.ApplyResources(Me.DeleteEACToolStripMenuItem, "DeleteEACToolStripMenuItem")
        '
        'treeSiteMenu
        '
        Me.treeSiteMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddEACToSiteToolStripMenuItem, Me.ToolStripSeparator4, Me.RefreshToolStripMenuItem})
        Me.treeSiteMenu.Name = "treeSiteMenu"
        resources.ApplyResources(Me.treeSiteMenu, "treeSiteMenu")
        '
        'AddEACToSiteToolStripMenuItem
        '
        Me.AddEACToSiteToolStripMenuItem.Name = "AddEACToSiteToolStripMenuItem"
        resources.ApplyResources(Me.AddEACToSiteToolStripMenuItem, "AddEACToSiteToolStripMenuItem")
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        resources.ApplyResources(Me.ToolStripSeparator4, "ToolStripSeparator4")
        '
        'RefreshToolStripMenuItem
        '
        Me.RefreshToolStripMenuItem.Name = "RefreshToolStripMenuItem"
        resources.ApplyResources(Me.RefreshToolStripMenuItem, "RefreshToolStripMenuItem")
        '
        'treeEAMMenu
        '
        Me.treeEAMMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditEAMToolStripMenuItem, Me.RemoveEAMToolStripMenuItem, Me.RemoveDuplicateEAMToolStripMenuItem, Me.SetEAMToNormalToolStripMenuItem})
        Me.treeEAMMenu.Name = "treeSiteMenu"
        resources.ApplyResources(Me.treeEAMMenu, "treeEAMMenu")
        '
        'EditEAMToolStripMenuItem
        '
        Me.EditEAMToolStripMenuItem.Name = "EditEAMToolStripMenuItem"
        resources.ApplyResources(Me.EditEAMToolStripMenuItem, "EditEAMToolStripMenuItem")
        '
        'RemoveEAMToolStripMenuItem
        '
        Me.RemoveEAMToolStripMenuItem.Name = "RemoveEAMToolStripMenuItem"
        resources.ApplyResources(Me.RemoveEAMToolStripMenuItem, "RemoveEAMToolStripMenuItem")
        '
        'RemoveDuplicateEAMToolStripMenuItem
        '
        Me.RemoveDuplicateEAMToolStripMenuItem.Name = "RemoveDuplicateEAMToolStripMenuItem"
        resources.ApplyResources(Me.RemoveDuplicateEAMToolStripMenuItem, "RemoveDuplicateEAMToolStripMenuItem")
        '
        'SetEAMToNormalToolStripMenuItem
        '
        Me.SetEAMToNormalToolStripMenuItem.Name = "SetEAMToNormalToolStripMenuItem"
        resources.ApplyResources(Me.SetEAMToNormalToolStripMenuItem, "SetEAMToNormalToolStripMenuItem")
        '
        'mainSC
        '
        resources.ApplyResources(Me.mainSC, "mainSC")
        Me.mainSC.Name = "mainSC"
        '
        'mainSC.Panel1
        '
        Me.mainSC.Panel1.Controls.Add(Me.eacTV)
        '
        'mainSC.Panel2
        '
        Me.mainSC.Panel2.Controls.Add(Me.infoSC)
        '
        'infoSC
        '
        resources.ApplyResources(Me.infoSC, "infoSC")
        Me.infoSC.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.infoSC.Name = "infoSC"
        '
        'infoSC.Panel1
        '
        Me.infoSC.Panel1.Controls.Add(Me.controllerSerialTB)
        Me.infoSC.Panel1.Controls.Add(Me.controllerSerialLabel)
        Me.infoSC.Panel1.Controls.Add(Me.multiModeTB)
        Me.infoSC.Panel1.Controls.Add(Me.belmemexEyeModeLabel)
        Me.infoSC.Panel1.Controls.Add(Me.refreshEACTreeBtn)
        Me.infoSC.Panel1.Controls.Add(Me.enableAutoRefreshCB)
        Me.infoSC.Panel1.Controls.Add(Me.gmtlastContactDiffAlertLabel)
        Me.infoSC.Panel1.Controls.Add(Me.eacTaskFilterGB)
        Me.infoSC.Panel1.Controls.Add(Me.dgvInfoLabel)
        Me.infoSC.Panel1.Controls.Add(Me.selectionTypeTB)
        Me.infoSC.Panel1.Controls.Add(Me.Label5)
        Me.infoSC.Panel1.Controls.Add(Me.ipFilterTB)
        Me.infoSC.Panel1.Controls.Add(Me.Label2)
        Me.infoSC.Panel1.Controls.Add(Me.gmtLastContactedTB)
        Me.infoSC.Panel1.Controls.Add(Me.Label1)
        Me.infoSC.Panel1.Controls.Add(Me.Label4)
        Me.infoSC.Panel1.Controls.Add(Me.guidTB)
        Me.infoSC.Panel1.Controls.Add(Me.nameTB)
        Me.infoSC.Panel1.Controls.Add(Me.Label3)
        '
        'infoSC.Panel2
        '
        Me.infoSC.Panel2.Controls.Add(Me.SCMDGV)
        '
        'controllerSerialTB
        '
        resources.ApplyResources(Me.controllerSerialTB, "controllerSerialTB")
        Me.controllerSerialTB.Name = "controllerSerialTB"
        Me.controllerSerialTB.ReadOnly = True
        '
        'controllerSerialLabel
        '
        resources.ApplyResources(Me.controllerSerialLabel, "controllerSerialLabel")
        Me.controllerSerialLabel.Name = "controllerSerialLabel"
        '
        'multiModeTB
        '
        resources.ApplyResources(Me.multiModeTB, "multiModeTB")
        Me.multiModeTB.Name = "multiModeTB"
        Me.multiModeTB.ReadOnly = True
        '
        'belmemexEyeModeLabel
        '
        resources.ApplyResources(Me.belmemexEyeModeLabel, "belmemexEyeModeLabel")
        Me.belmemexEyeModeLabel.Name = "belmemexEyeModeLabel"
        '
        'refreshEACTreeBtn
        '
        resources.ApplyResources(Me.refreshEACTreeBtn, "refreshEACTreeBtn")
        Me.refreshEACTreeBtn.Name = "refreshEACTreeBtn"
        Me.refreshEACTreeBtn.UseVisualStyleBackColor = True
        '
        'enableAutoRefreshCB
        '
        resources.ApplyResources(Me.enableAutoRefreshCB, "enableAutoRefreshCB")
        Me.enableAutoRefreshCB.Name = "enableAutoRefreshCB"
        Me.enableAutoRefreshCB.UseVisualStyleBackColor = True
        '
        'gmtlastContactDiffAlertLabel
        '
        resources.ApplyResources(Me.gmtlastContactDiffAlertLabel, "gmtlastContactDiffAlertLabel")
        Me.gmtlastContactDiffAlertLabel.ForeColor = System.Drawing.Color.Red
        Me.gmtlastContactDiffAlertLabel.Name = "gmtlastContactDiffAlertLabel"
        '
        'eacTaskFilterGB
        '
        Me.eacTaskFilterGB.Controls.Add(Me.taskFilterRBLastDays)
        Me.eacTaskFilterGB.Controls.Add(Me.refreshTaskBtn)
        Me.eacTaskFilterGB.Controls.Add(Me.taskFilterRBIncompleteOnly)
        Me.eacTaskFilterGB.Controls.Add(Me.Label7)
        Me.eacTaskFilterGB.Controls.Add(Me.eacTaskListDaysFilterCB)
        resources.ApplyResources(Me.eacTaskFilterGB, "eacTaskFilterGB")
        Me.eacTaskFilterGB.Name = "eacTaskFilterGB"
        Me.eacTaskFilterGB.TabStop = False
        '
        'taskFilterRBLastDays
        '
        resources.ApplyResources(Me.taskFilterRBLastDays, "taskFilterRBLastDays")
        Me.taskFilterRBLastDays.Name = "taskFilterRBLastDays"
        Me.taskFilterRBLastDays.TabStop = True
        Me.taskFilterRBLastDays.UseVisualStyleBackColor = True
        '
        'refreshTaskBtn
        '
        resources.ApplyResources(Me.refreshTaskBtn, "refreshTaskBtn")
        Me.refreshTaskBtn.Name = "refreshTaskBtn"
        Me.refreshTaskBtn.UseVisualStyleBackColor = True
        '
        'taskFilterRBIncompleteOnly
        '
        resources.ApplyResources(Me.taskFilterRBIncompleteOnly, "taskFilterRBIncompleteOnly")
        Me.taskFilterRBIncompleteOnly.Name = "taskFilterRBIncompleteOnly"
        Me.taskFilterRBIncompleteOnly.TabStop = True
        Me.taskFilterRBIncompleteOnly.UseVisualStyleBackColor = True
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'eacTaskListDaysFilterCB
        '
        Me.eacTaskListDaysFilterCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.eacTaskListDaysFilterCB.FormattingEnabled = True
        resources.ApplyResources(Me.eacTaskListDaysFilterCB, "eacTaskListDaysFilterCB")
        Me.eacTaskListDaysFilterCB.Name = "eacTaskListDaysFilterCB"
        '
        'dgvInfoLabel
        '
        resources.ApplyResources(Me.dgvInfoLabel, "dgvInfoLabel")
        Me.dgvInfoLabel.Name = "dgvInfoLabel"
        '
        'selectionTypeTB
        '
        resources.ApplyResources(Me.selectionTypeTB, "selectionTypeTB")
        Me.selectionTypeTB.Name = "selectionTypeTB"
        Me.selectionTypeTB.ReadOnly = True
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'ipFilterTB
        '
        resources.ApplyResources(Me.ipFilterTB, "ipFilterTB")
        Me.ipFilterTB.Name = "ipFilterTB"
        Me.ipFilterTB.ReadOnly = True
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'gmtLastContactedTB
        '
        resources.ApplyResources(Me.gmtLastContactedTB, "gmtLastContactedTB")
        Me.gmtLastContactedTB.Name = "gmtLastContactedTB"
        Me.gmtLastContactedTB.ReadOnly = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'guidTB
        '
        resources.ApplyResources(Me.guidTB, "guidTB")
        Me.guidTB.Name = "guidTB"
        Me.guidTB.ReadOnly = True
        '
        'nameTB
        '
        resources.ApplyResources(Me.nameTB, "nameTB")
        Me.nameTB.Name = "nameTB"
        Me.nameTB.ReadOnly = True
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'SCMDGV
        '
        Me.SCMDGV.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        resources.ApplyResources(Me.SCMDGV, "SCMDGV")
        Me.SCMDGV.Name = "SCMDGV"
        '
        'taskDGVMenu
        '
        Me.taskDGVMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem2})
        Me.taskDGVMenu.Name = "treeSiteMenu"
        resources.ApplyResources(Me.taskDGVMenu, "taskDGVMenu")
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        resources.ApplyResources(Me.ToolStripMenuItem2, "ToolStripMenuItem2")
        '
        'treeSegmentMenu
        '
        Me.treeSegmentMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GoToSegmentToolStripMenuItem})
        Me.treeSegmentMenu.Name = "treeSegmentMenu"
        resources.ApplyResources(Me.treeSegmentMenu, "treeSegmentMenu")
        '
        'GoToSegmentToolStripMenuItem
        '
        Me.GoToSegmentToolStripMenuItem.Name = "GoToSegmentToolStripMenuItem"
        resources.ApplyResources(Me.GoToSegmentToolStripMenuItem, "GoToSegmentToolStripMenuItem")
        '
        'RestartControllerToolStripMenuItem
        '
        Me.RestartControllerToolStripMenuItem.Name = "RestartControllerToolStripMenuItem"
        resources.ApplyResources(Me.RestartControllerToolStripMenuItem, "RestartControllerToolStripMenuItem")
        '
        'ClearLocalDatabaseToolStripMenuItem
        '
        Me.ClearLocalDatabaseToolStripMenuItem.Name = "ClearLocalDatabaseToolStripMenuItem"
        resources.ApplyResources(Me.ClearLocalDatabaseToolStripMenuItem, "ClearLocalDatabaseToolStripMenuItem")
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        resources.ApplyResources(Me.ToolStripSeparator5, "ToolStripSeparator5")
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        resources.ApplyResources(Me.ToolStripSeparator6, "ToolStripSeparator6")
        '
        'FormEACSiteManager
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.mainSC)
        Me.Name = "FormEACSiteManager"
        Me.treeEACMenu.ResumeLayout(False)
        Me.treeSiteMenu.ResumeLayout(False)
        Me.treeEAMMenu.ResumeLayout(False)
        Me.mainSC.Panel1.ResumeLayout(False)
        Me.mainSC.Panel2.ResumeLayout(False)
        CType(Me.mainSC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mainSC.ResumeLayout(False)
        Me.infoSC.Panel1.ResumeLayout(False)
        Me.infoSC.Panel1.PerformLayout()
        Me.infoSC.Panel2.ResumeLayout(False)
        CType(Me.infoSC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.infoSC.ResumeLayout(False)
        Me.eacTaskFilterGB.ResumeLayout(False)
        Me.eacTaskFilterGB.PerformLayout()
        CType(Me.SCMDGV, System.ComponentModel.ISupportInitialize).EndInit()
        Me.taskDGVMenu.ResumeLayout(False)
        Me.treeSegmentMenu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents treeEACMenu As ContextMenuStrip
    Friend WithEvents treeSiteMenu As ContextMenuStrip
    Friend WithEvents AddEACToSiteToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents treeEAMMenu As ContextMenuStrip
    Friend WithEvents EditEAMToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents mainSC As SplitContainer
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents nameTB As TextBox
    Friend WithEvents guidTB As TextBox
    Friend WithEvents EditEACToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents RemoveEAMToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents infoSC As SplitContainer
    Friend WithEvents PingEACToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents RemoveEACToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SCMDGV As DataGridView
    Friend WithEvents gmtLastContactedTB As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents SetEAMToNormalToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
End Class
End Namespace
