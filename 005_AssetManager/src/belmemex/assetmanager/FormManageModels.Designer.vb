Namespace belmemex.assetmanager
Partial Public Class FormManageModels
	Inherits Global.belmemex.util.BelmemexForm

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormManageModels))
        Me.topPanel = New System.Windows.Forms.Panel()
        Me.ToolBar1 = New System.Windows.Forms.ToolBar()
        Me.TextBoxModelName = New System.Windows.Forms.TextBox()
        Me.LabelModelName = New System.Windows.Forms.Label()
        Me.TextBoxDateCreated = New System.Windows.Forms.TextBox()
        Me.LabelDateCreated = New System.Windows.Forms.Label()
        Me.TextBoxCreatedBy = New System.Windows.Forms.TextBox()
        Me.LabelCreatedBy = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPageModels = New System.Windows.Forms.TabPage()
        Me.TreeViewLeft = New System.Windows.Forms.TreeView()
        Me.contextMenu1 = New System.Windows.Forms.ContextMenu()
        Me.PanelButtons = New System.Windows.Forms.Panel()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonAssign = New System.Windows.Forms.Button()
        Me.ButtonOk = New System.Windows.Forms.Button()
        Me.TabControl2 = New System.Windows.Forms.TabControl()
        Me.tpAA = New System.Windows.Forms.TabPage()
        Me.aaSC = New System.Windows.Forms.SplitContainer()
        Me.PanelAATabControl = New System.Windows.Forms.Panel()
        Me.panelNP = New System.Windows.Forms.Panel()
        Me.PanelAALevels = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.LabelEu7 = New System.Windows.Forms.Label()
        Me.LabelEu3 = New System.Windows.Forms.Label()
        Me.LabelEu8 = New System.Windows.Forms.Label()
        Me.LabelEu4 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBoxAlarmAbovePercent7 = New System.Windows.Forms.TextBox()
        Me.TextBoxAlertAbovePercent3 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBoxAlarmBelowPercent8 = New System.Windows.Forms.TextBox()
        Me.TextBoxAlertBelowPercent4 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.LabelEu5 = New System.Windows.Forms.Label()
        Me.LabelEu6 = New System.Windows.Forms.Label()
        Me.LabelEu2 = New System.Windows.Forms.Label()
        Me.LabelEu1 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBoxAlarmAbove5 = New System.Windows.Forms.TextBox()
        Me.TextBoxAlertAbove1 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBoxAlarmBelow6 = New System.Windows.Forms.TextBox()
        Me.TextBoxAlertBelow2 = New System.Windows.Forms.TextBox()
        Me.LabelAlarm = New System.Windows.Forms.Label()
        Me.CautionLabel = New System.Windows.Forms.Label()
        Me.tpTS = New System.Windows.Forms.TabPage()
        Me.testSetupSC = New System.Windows.Forms.SplitContainer()
        Me.PanelTSTabControl = New System.Windows.Forms.Panel()
        Me.testSetupBottomSC = New System.Windows.Forms.SplitContainer()
        Me.testLocationPanel = New System.Windows.Forms.Panel()
        Me.testLocBtn = New System.Windows.Forms.Button()
        Me.testLocationCB = New System.Windows.Forms.ComboBox()
        Me.PanelTSLevels = New System.Windows.Forms.Panel()
        Me.tpFZ = New System.Windows.Forms.TabPage()
        Me.PanelFZList = New System.Windows.Forms.Panel()
        Me.lvFZ = New System.Windows.Forms.ListView()
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.PanelFZText = New System.Windows.Forms.Panel()
        Me.rtbFZDesc = New System.Windows.Forms.RichTextBox()
        Me.lblFZSevere = New System.Windows.Forms.Label()
        Me.lblFZCaution = New System.Windows.Forms.Label()
        Me.rtbFZSevere = New System.Windows.Forms.RichTextBox()
        Me.rtbFZCaution = New System.Windows.Forms.RichTextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblFZDesc = New System.Windows.Forms.Label()
        Me.tpMloc = New System.Windows.Forms.TabPage()
        Me.PanelMlocList = New System.Windows.Forms.Panel()
        Me.lvMlocDesc = New System.Windows.Forms.ListView()
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.PanelMlocText = New System.Windows.Forms.Panel()
        Me.rtbMlocDesc = New System.Windows.Forms.RichTextBox()
        Me.lblMlocDesc = New System.Windows.Forms.Label()
        Me.tpAssets = New System.Windows.Forms.TabPage()
        Me.pnlAssets = New System.Windows.Forms.Panel()
        Me.pnlAssetList = New System.Windows.Forms.Panel()
        Me.lvAssetList = New System.Windows.Forms.ListView()
        Me.pnlAssetControls = New System.Windows.Forms.Panel()
        Me.ButtonResetAssetAA = New System.Windows.Forms.Button()
        Me.ButtonResetAssetTS = New System.Windows.Forms.Button()
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.modelSettingsSC = New System.Windows.Forms.SplitContainer()
        Me.bodySC = New System.Windows.Forms.SplitContainer()
        Me.containerSC = New System.Windows.Forms.SplitContainer()
        Me.topPanel.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPageModels.SuspendLayout()
        Me.PanelButtons.SuspendLayout()
        Me.TabControl2.SuspendLayout()
        Me.tpAA.SuspendLayout()
        Me.aaSC.Panel1.SuspendLayout()
        Me.aaSC.Panel2.SuspendLayout()
        Me.aaSC.SuspendLayout()
        Me.PanelAALevels.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.tpTS.SuspendLayout()
        Me.testSetupSC.Panel1.SuspendLayout()
        Me.testSetupSC.Panel2.SuspendLayout()
        Me.testSetupSC.SuspendLayout()
        Me.testSetupBottomSC.Panel1.SuspendLayout()
        Me.testSetupBottomSC.Panel2.SuspendLayout()
        Me.testSetupBottomSC.SuspendLayout()
        Me.testLocationPanel.SuspendLayout()
        Me.tpFZ.SuspendLayout()
        Me.PanelFZList.SuspendLayout()
        Me.PanelFZText.SuspendLayout()
        Me.tpMloc.SuspendLayout()
        Me.PanelMlocList.SuspendLayout()
        Me.PanelMlocText.SuspendLayout()
        Me.tpAssets.SuspendLayout()
        Me.pnlAssets.SuspendLayout()
        Me.pnlAssetList.SuspendLayout()
        Me.pnlAssetControls.SuspendLayout()
        Me.modelSettingsSC.Panel1.SuspendLayout()
        Me.modelSettingsSC.Panel2.SuspendLayout()
        Me.modelSettingsSC.SuspendLayout()
        Me.bodySC.Panel1.SuspendLayout()
        Me.bodySC.Panel2.SuspendLayout()
        Me.bodySC.SuspendLayout()
        Me.containerSC.Panel1.SuspendLayout()
        Me.containerSC.Panel2.SuspendLayout()
        Me.containerSC.SuspendLayout()
        Me.SuspendLayout()
        '
        'topPanel
        '
        Me.topPanel.BackColor = System.Drawing.SystemColors.Control
        Me.topPanel.Controls.Add(Me.ToolBar1)
        Me.topPanel.Controls.Add(Me.TextBoxModelName)
        Me.topPanel.Controls.Add(Me.LabelModelName)
        Me.topPanel.Controls.Add(Me.TextBoxDateCreated)
        Me.topPanel.Controls.Add(Me.LabelDateCreated)
        Me.topPanel.Controls.Add(Me.TextBoxCreatedBy)
        Me.topPanel.Controls.Add(Me.LabelCreatedBy)
        Me.topPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.topPanel.Location = New System.Drawing.Point(0, 0)
        Me.topPanel.Name = "topPanel"
        Me.topPanel.Size = New System.Drawing.Size(851, 73)
        Me.topPanel.TabIndex = 10
        '
        'ToolBar1
        '
        Me.ToolBar1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ToolBar1.ButtonSize = New System.Drawing.Size(70, 25)
        Me.ToolBar1.CausesValidation = False
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(851, 32)
        Me.ToolBar1.TabIndex = 10
        Me.ToolBar1.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        '
        'TextBoxModelName
        '
        Me.TextBoxModelName.BackColor = System.Drawing.SystemColors.Control
        Me.TextBoxModelName.Enabled = False
        Me.TextBoxModelName.Location = New System.Drawing.Point(577, 40)
        Me.TextBoxModelName.Name = "TextBoxModelName"
        Me.TextBoxModelName.Size = New System.Drawing.Size(128, 20)
        Me.TextBoxModelName.TabIndex = 1
        '
        'LabelModelName
        '
        Me.LabelModelName.Location = New System.Drawing.Point(501, 40)
        Me.LabelModelName.Name = "LabelModelName"
        Me.LabelModelName.Size = New System.Drawing.Size(70, 16)
        Me.LabelModelName.TabIndex = 8
        Me.LabelModelName.Text = "Model Name"
        '
        'TextBoxDateCreated
        '
        Me.TextBoxDateCreated.Enabled = False
        Me.TextBoxDateCreated.Location = New System.Drawing.Point(304, 40)
        Me.TextBoxDateCreated.Name = "TextBoxDateCreated"
        Me.TextBoxDateCreated.ReadOnly = True
        Me.TextBoxDateCreated.Size = New System.Drawing.Size(128, 20)
        Me.TextBoxDateCreated.TabIndex = 3
        '
        'LabelDateCreated
        '
        Me.LabelDateCreated.Location = New System.Drawing.Point(224, 40)
        Me.LabelDateCreated.Name = "LabelDateCreated"
        Me.LabelDateCreated.Size = New System.Drawing.Size(72, 16)
        Me.LabelDateCreated.TabIndex = 2
        Me.LabelDateCreated.Text = "Date Created"
        '
        'TextBoxCreatedBy
        '
        Me.TextBoxCreatedBy.Enabled = False
        Me.TextBoxCreatedBy.Location = New System.Drawing.Point(72, 40)
        Me.TextBoxCreatedBy.Name = "TextBoxCreatedBy"
        Me.TextBoxCreatedBy.ReadOnly = True
        Me.TextBoxCreatedBy.Size = New System.Drawing.Size(136, 20)
        Me.TextBoxCreatedBy.TabIndex = 1
        '
        'LabelCreatedBy
        '
        Me.LabelCreatedBy.Location = New System.Drawing.Point(8, 40)
        Me.LabelCreatedBy.Name = "LabelCreatedBy"
        Me.LabelCreatedBy.Size = New System.Drawing.Size(64, 16)
        Me.LabelCreatedBy.TabIndex = 0
        Me.LabelCreatedBy.Text = "Created By"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPageModels)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(196, 646)
        Me.TabControl1.TabIndex = 11
        '
        'TabPageModels
        '
        Me.TabPageModels.Controls.Add(Me.TreeViewLeft)
        Me.TabPageModels.Location = New System.Drawing.Point(4, 22)
        Me.TabPageModels.Name = "TabPageModels"
        Me.TabPageModels.Size = New System.Drawing.Size(188, 620)
        Me.TabPageModels.TabIndex = 0
        Me.TabPageModels.Text = "Models"
        Me.TabPageModels.UseVisualStyleBackColor = True
        '
        'TreeViewLeft
        '
        Me.TreeViewLeft.ContextMenu = Me.contextMenu1
        Me.TreeViewLeft.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeViewLeft.HideSelection = False
        Me.TreeViewLeft.Location = New System.Drawing.Point(0, 0)
        Me.TreeViewLeft.Name = "TreeViewLeft"
        Me.TreeViewLeft.Size = New System.Drawing.Size(188, 620)
        Me.TreeViewLeft.TabIndex = 10
        '
        'PanelButtons
        '
        Me.PanelButtons.Controls.Add(Me.ButtonCancel)
        Me.PanelButtons.Controls.Add(Me.ButtonAssign)
        Me.PanelButtons.Controls.Add(Me.ButtonOk)
        Me.PanelButtons.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelButtons.Location = New System.Drawing.Point(0, 0)
        Me.PanelButtons.Name = "PanelButtons"
        Me.PanelButtons.Size = New System.Drawing.Size(645, 40)
        Me.PanelButtons.TabIndex = 11
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Location = New System.Drawing.Point(390, 2)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(119, 35)
        Me.ButtonCancel.TabIndex = 10
        Me.ButtonCancel.Tag = ""
        Me.ButtonCancel.Text = "Cancel"
        '
        'ButtonAssign
        '
        Me.ButtonAssign.Location = New System.Drawing.Point(516, 2)
        Me.ButtonAssign.Name = "ButtonAssign"
        Me.ButtonAssign.Size = New System.Drawing.Size(119, 35)
        Me.ButtonAssign.TabIndex = 10
        Me.ButtonAssign.Tag = ""
        Me.ButtonAssign.Text = "Apply"
        '
        'ButtonOk
        '
        Me.ButtonOk.Location = New System.Drawing.Point(265, 2)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(119, 35)
        Me.ButtonOk.TabIndex = 10
        Me.ButtonOk.Tag = ""
        Me.ButtonOk.Text = "OK"
        '
        'TabControl2
        '
        Me.TabControl2.Controls.Add(Me.tpAA)
        Me.TabControl2.Controls.Add(Me.tpTS)
        Me.TabControl2.Controls.Add(Me.tpFZ)
        Me.TabControl2.Controls.Add(Me.tpMloc)
        Me.TabControl2.Controls.Add(Me.tpAssets)
        Me.TabControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl2.Location = New System.Drawing.Point(0, 0)
        Me.TabControl2.Name = "TabControl2"
        Me.TabControl2.SelectedIndex = 0
        Me.TabControl2.Size = New System.Drawing.Size(645, 604)
        Me.TabControl2.TabIndex = 0
        '
        'tpAA
        '
        Me.tpAA.Controls.Add(Me.aaSC)
        Me.tpAA.Controls.Add(Me.PanelAALevels)
        Me.tpAA.Location = New System.Drawing.Point(4, 22)
        Me.tpAA.Name = "tpAA"
        Me.tpAA.Size = New System.Drawing.Size(637, 578)
        Me.tpAA.TabIndex = 0
        Me.tpAA.Text = "Alert Alarms"
        '
        'aaSC
        '
        Me.aaSC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.aaSC.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.aaSC.IsSplitterFixed = True
        Me.aaSC.Location = New System.Drawing.Point(0, 0)
        Me.aaSC.Name = "aaSC"
        '
        'aaSC.Panel1
        '
        Me.aaSC.Panel1.Controls.Add(Me.PanelAATabControl)
        '
        'aaSC.Panel2
        '
        Me.aaSC.Panel2.Controls.Add(Me.panelNP)
        Me.aaSC.Size = New System.Drawing.Size(637, 463)
        Me.aaSC.SplitterDistance = 458
        Me.aaSC.TabIndex = 30
        '
        'PanelAATabControl
        '
        Me.PanelAATabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelAATabControl.Location = New System.Drawing.Point(0, 0)
        Me.PanelAATabControl.Name = "PanelAATabControl"
        Me.PanelAATabControl.Size = New System.Drawing.Size(458, 463)
        Me.PanelAATabControl.TabIndex = 29
        '
        'panelNP
        '
        Me.panelNP.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelNP.Location = New System.Drawing.Point(0, 0)
        Me.panelNP.Name = "panelNP"
        Me.panelNP.Size = New System.Drawing.Size(175, 463)
        Me.panelNP.TabIndex = 0
        '
        'PanelAALevels
        '
        Me.PanelAALevels.BackColor = System.Drawing.SystemColors.Control
        Me.PanelAALevels.Controls.Add(Me.GroupBox1)
        Me.PanelAALevels.Controls.Add(Me.GroupBox2)
        Me.PanelAALevels.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelAALevels.Location = New System.Drawing.Point(0, 463)
        Me.PanelAALevels.Name = "PanelAALevels"
        Me.PanelAALevels.Size = New System.Drawing.Size(637, 115)
        Me.PanelAALevels.TabIndex = 27
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.LabelEu7)
        Me.GroupBox1.Controls.Add(Me.LabelEu3)
        Me.GroupBox1.Controls.Add(Me.LabelEu8)
        Me.GroupBox1.Controls.Add(Me.LabelEu4)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.TextBoxAlarmAbovePercent7)
        Me.GroupBox1.Controls.Add(Me.TextBoxAlertAbovePercent3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.TextBoxAlarmBelowPercent8)
        Me.GroupBox1.Controls.Add(Me.TextBoxAlertBelowPercent4)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Location = New System.Drawing.Point(348, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(280, 104)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Change From Baseline"
        '
        'LabelEu7
        '
        Me.LabelEu7.Location = New System.Drawing.Point(232, 72)
        Me.LabelEu7.Name = "LabelEu7"
        Me.LabelEu7.Size = New System.Drawing.Size(40, 16)
        Me.LabelEu7.TabIndex = 12
        Me.LabelEu7.Text = "%"
        '
        'LabelEu3
        '
        Me.LabelEu3.Location = New System.Drawing.Point(232, 40)
        Me.LabelEu3.Name = "LabelEu3"
        Me.LabelEu3.Size = New System.Drawing.Size(40, 16)
        Me.LabelEu3.TabIndex = 11
        Me.LabelEu3.Text = "%"
        '
        'LabelEu8
        '
        Me.LabelEu8.Location = New System.Drawing.Point(120, 72)
        Me.LabelEu8.Name = "LabelEu8"
        Me.LabelEu8.Size = New System.Drawing.Size(48, 16)
        Me.LabelEu8.TabIndex = 10
        Me.LabelEu8.Text = "%"
        '
        'LabelEu4
        '
        Me.LabelEu4.Location = New System.Drawing.Point(120, 40)
        Me.LabelEu4.Name = "LabelEu4"
        Me.LabelEu4.Size = New System.Drawing.Size(48, 16)
        Me.LabelEu4.TabIndex = 9
        Me.LabelEu4.Text = "%"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(176, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 16)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Above"
        '
        'TextBoxAlarmAbovePercent7
        '
        Me.TextBoxAlarmAbovePercent7.Location = New System.Drawing.Point(168, 72)
        Me.TextBoxAlarmAbovePercent7.Name = "TextBoxAlarmAbovePercent7"
        Me.TextBoxAlarmAbovePercent7.Size = New System.Drawing.Size(56, 20)
        Me.TextBoxAlarmAbovePercent7.TabIndex = 6
        '
        'TextBoxAlertAbovePercent3
        '
        Me.TextBoxAlertAbovePercent3.Location = New System.Drawing.Point(168, 40)
        Me.TextBoxAlertAbovePercent3.Name = "TextBoxAlertAbovePercent3"
        Me.TextBoxAlertAbovePercent3.Size = New System.Drawing.Size(56, 20)
        Me.TextBoxAlertAbovePercent3.TabIndex = 5
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(56, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 16)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Below"
        '
        'TextBoxAlarmBelowPercent8
        '
        Me.TextBoxAlarmBelowPercent8.Location = New System.Drawing.Point(56, 72)
        Me.TextBoxAlarmBelowPercent8.Name = "TextBoxAlarmBelowPercent8"
        Me.TextBoxAlarmBelowPercent8.Size = New System.Drawing.Size(56, 20)
        Me.TextBoxAlarmBelowPercent8.TabIndex = 3
        '
        'TextBoxAlertBelowPercent4
        '
        Me.TextBoxAlertBelowPercent4.Location = New System.Drawing.Point(56, 40)
        Me.TextBoxAlertBelowPercent4.Name = "TextBoxAlertBelowPercent4"
        Me.TextBoxAlertBelowPercent4.Size = New System.Drawing.Size(56, 20)
        Me.TextBoxAlertBelowPercent4.TabIndex = 2
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 72)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(40, 16)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "Severe"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(8, 40)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(56, 16)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Caution"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.LabelEu5)
        Me.GroupBox2.Controls.Add(Me.LabelEu6)
        Me.GroupBox2.Controls.Add(Me.LabelEu2)
        Me.GroupBox2.Controls.Add(Me.LabelEu1)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.TextBoxAlarmAbove5)
        Me.GroupBox2.Controls.Add(Me.TextBoxAlertAbove1)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.TextBoxAlarmBelow6)
        Me.GroupBox2.Controls.Add(Me.TextBoxAlertBelow2)
        Me.GroupBox2.Controls.Add(Me.LabelAlarm)
        Me.GroupBox2.Controls.Add(Me.CautionLabel)
        Me.GroupBox2.Location = New System.Drawing.Point(19, 8)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(288, 104)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Warning Level"
        '
        'LabelEu5
        '
        Me.LabelEu5.Location = New System.Drawing.Point(232, 72)
        Me.LabelEu5.Name = "LabelEu5"
        Me.LabelEu5.Size = New System.Drawing.Size(48, 16)
        Me.LabelEu5.TabIndex = 11
        Me.LabelEu5.Text = "L"
        '
        'LabelEu6
        '
        Me.LabelEu6.Location = New System.Drawing.Point(120, 72)
        Me.LabelEu6.Name = "LabelEu6"
        Me.LabelEu6.Size = New System.Drawing.Size(40, 16)
        Me.LabelEu6.TabIndex = 10
        Me.LabelEu6.Text = "L"
        '
        'LabelEu2
        '
        Me.LabelEu2.Location = New System.Drawing.Point(120, 44)
        Me.LabelEu2.Name = "LabelEu2"
        Me.LabelEu2.Size = New System.Drawing.Size(40, 16)
        Me.LabelEu2.TabIndex = 9
        Me.LabelEu2.Text = "L2"
        '
        'LabelEu1
        '
        Me.LabelEu1.Location = New System.Drawing.Point(232, 40)
        Me.LabelEu1.Name = "LabelEu1"
        Me.LabelEu1.Size = New System.Drawing.Size(48, 16)
        Me.LabelEu1.TabIndex = 8
        Me.LabelEu1.Text = "L"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(168, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(40, 16)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Above"
        '
        'TextBoxAlarmAbove5
        '
        Me.TextBoxAlarmAbove5.Location = New System.Drawing.Point(168, 72)
        Me.TextBoxAlarmAbove5.Name = "TextBoxAlarmAbove5"
        Me.TextBoxAlarmAbove5.Size = New System.Drawing.Size(56, 20)
        Me.TextBoxAlarmAbove5.TabIndex = 6
        '
        'TextBoxAlertAbove1
        '
        Me.TextBoxAlertAbove1.Location = New System.Drawing.Point(168, 40)
        Me.TextBoxAlertAbove1.Name = "TextBoxAlertAbove1"
        Me.TextBoxAlertAbove1.Size = New System.Drawing.Size(56, 20)
        Me.TextBoxAlertAbove1.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(56, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(40, 16)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Below"
        '
        'TextBoxAlarmBelow6
        '
        Me.TextBoxAlarmBelow6.Location = New System.Drawing.Point(56, 72)
        Me.TextBoxAlarmBelow6.Name = "TextBoxAlarmBelow6"
        Me.TextBoxAlarmBelow6.Size = New System.Drawing.Size(56, 20)
        Me.TextBoxAlarmBelow6.TabIndex = 3
        '
        'TextBoxAlertBelow2
        '
        Me.TextBoxAlertBelow2.Location = New System.Drawing.Point(56, 40)
        Me.TextBoxAlertBelow2.Name = "TextBoxAlertBelow2"
        Me.TextBoxAlertBelow2.Size = New System.Drawing.Size(56, 20)
        Me.TextBoxAlertBelow2.TabIndex = 2
        '
        'LabelAlarm
        '
        Me.LabelAlarm.Location = New System.Drawing.Point(8, 72)
        Me.LabelAlarm.Name = "LabelAlarm"
        Me.LabelAlarm.Size = New System.Drawing.Size(40, 16)
        Me.LabelAlarm.TabIndex = 1
        Me.LabelAlarm.Text = "Severe"
        '
        'CautionLabel
        '
        Me.CautionLabel.Location = New System.Drawing.Point(8, 40)
        Me.CautionLabel.Name = "CautionLabel"
        Me.CautionLabel.Size = New System.Drawing.Size(48, 16)
        Me.CautionLabel.TabIndex = 0
        Me.CautionLabel.Text = "Caution"
        '
        'tpTS
        '
        Me.tpTS.Controls.Add(Me.testSetupSC)
        Me.tpTS.Location = New System.Drawing.Point(4, 22)
        Me.tpTS.Name = "tpTS"
        Me.tpTS.Size = New System.Drawing.Size(637, 576)
        Me.tpTS.TabIndex = 0
        Me.tpTS.Text = "Test Setup"
        '
        'testSetupSC
        '
        Me.testSetupSC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.testSetupSC.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.testSetupSC.IsSplitterFixed = True
        Me.testSetupSC.Location = New System.Drawing.Point(0, 0)
        Me.testSetupSC.Margin = New System.Windows.Forms.Padding(0)
        Me.testSetupSC.Name = "testSetupSC"
        Me.testSetupSC.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'testSetupSC.Panel1
        '
        Me.testSetupSC.Panel1.Controls.Add(Me.PanelTSTabControl)
        '
        'testSetupSC.Panel2
        '
        Me.testSetupSC.Panel2.Controls.Add(Me.testSetupBottomSC)
        Me.testSetupSC.Size = New System.Drawing.Size(637, 576)
        Me.testSetupSC.SplitterDistance = 210
        Me.testSetupSC.SplitterWidth = 1
        Me.testSetupSC.TabIndex = 0
        '
        'PanelTSTabControl
        '
        Me.PanelTSTabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelTSTabControl.Location = New System.Drawing.Point(0, 0)
        Me.PanelTSTabControl.Name = "PanelTSTabControl"
        Me.PanelTSTabControl.Size = New System.Drawing.Size(637, 210)
        Me.PanelTSTabControl.TabIndex = 29
        '
        'testSetupBottomSC
        '
        Me.testSetupBottomSC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.testSetupBottomSC.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.testSetupBottomSC.IsSplitterFixed = True
        Me.testSetupBottomSC.Location = New System.Drawing.Point(0, 0)
        Me.testSetupBottomSC.Name = "testSetupBottomSC"
        Me.testSetupBottomSC.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'testSetupBottomSC.Panel1
        '
        Me.testSetupBottomSC.Panel1.Controls.Add(Me.testLocationPanel)
        '
        'testSetupBottomSC.Panel2
        '
        Me.testSetupBottomSC.Panel2.Controls.Add(Me.PanelTSLevels)
        Me.testSetupBottomSC.Size = New System.Drawing.Size(637, 365)
        Me.testSetupBottomSC.SplitterDistance = 41
        Me.testSetupBottomSC.SplitterWidth = 2
        Me.testSetupBottomSC.TabIndex = 28
        '
        'testLocationPanel
        '
        Me.testLocationPanel.Controls.Add(Me.testLocBtn)
        Me.testLocationPanel.Controls.Add(Me.testLocationCB)
        Me.testLocationPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.testLocationPanel.Location = New System.Drawing.Point(0, 0)
        Me.testLocationPanel.Name = "testLocationPanel"
        Me.testLocationPanel.Size = New System.Drawing.Size(637, 41)
        Me.testLocationPanel.TabIndex = 0
        '
        'testLocBtn
        '
        Me.testLocBtn.Location = New System.Drawing.Point(280, 8)
        Me.testLocBtn.Name = "testLocBtn"
        Me.testLocBtn.Size = New System.Drawing.Size(24, 24)
        Me.testLocBtn.TabIndex = 1
        Me.testLocBtn.Text = ".."
        Me.testLocBtn.UseVisualStyleBackColor = True
        '
        'testLocationCB
        '
        Me.testLocationCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.testLocationCB.FormattingEnabled = True
        Me.testLocationCB.Location = New System.Drawing.Point(15, 11)
        Me.testLocationCB.Name = "testLocationCB"
        Me.testLocationCB.Size = New System.Drawing.Size(245, 21)
        Me.testLocationCB.TabIndex = 0
        '
        'PanelTSLevels
        '
        Me.PanelTSLevels.AutoScroll = True
        Me.PanelTSLevels.BackColor = System.Drawing.SystemColors.Control
        Me.PanelTSLevels.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelTSLevels.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelTSLevels.Location = New System.Drawing.Point(0, 0)
        Me.PanelTSLevels.Name = "PanelTSLevels"
        Me.PanelTSLevels.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.PanelTSLevels.Size = New System.Drawing.Size(637, 322)
        Me.PanelTSLevels.TabIndex = 27
        '
        'tpFZ
        '
        Me.tpFZ.Controls.Add(Me.PanelFZList)
        Me.tpFZ.Controls.Add(Me.PanelFZText)
        Me.tpFZ.Location = New System.Drawing.Point(4, 22)
        Me.tpFZ.Name = "tpFZ"
        Me.tpFZ.Size = New System.Drawing.Size(637, 576)
        Me.tpFZ.TabIndex = 1
        Me.tpFZ.Text = "Fault Zone Text"
        '
        'PanelFZList
        '
        Me.PanelFZList.Controls.Add(Me.lvFZ)
        Me.PanelFZList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelFZList.Location = New System.Drawing.Point(0, 0)
        Me.PanelFZList.Name = "PanelFZList"
        Me.PanelFZList.Size = New System.Drawing.Size(637, 339)
        Me.PanelFZList.TabIndex = 29
        '
        'lvFZ
        '
        Me.lvFZ.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2})
        Me.lvFZ.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvFZ.FullRowSelect = True
        Me.lvFZ.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvFZ.HideSelection = False
        Me.lvFZ.Location = New System.Drawing.Point(0, 0)
        Me.lvFZ.MultiSelect = False
        Me.lvFZ.Name = "lvFZ"
        Me.lvFZ.Size = New System.Drawing.Size(637, 339)
        Me.lvFZ.TabIndex = 0
        Me.lvFZ.UseCompatibleStateImageBehavior = False
        Me.lvFZ.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Width = 1500
        '
        'PanelFZText
        '
        Me.PanelFZText.BackColor = System.Drawing.SystemColors.Control
        Me.PanelFZText.Controls.Add(Me.rtbFZDesc)
        Me.PanelFZText.Controls.Add(Me.lblFZSevere)
        Me.PanelFZText.Controls.Add(Me.lblFZCaution)
        Me.PanelFZText.Controls.Add(Me.rtbFZSevere)
        Me.PanelFZText.Controls.Add(Me.rtbFZCaution)
        Me.PanelFZText.Controls.Add(Me.Label7)
        Me.PanelFZText.Controls.Add(Me.lblFZDesc)
        Me.PanelFZText.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelFZText.Location = New System.Drawing.Point(0, 339)
        Me.PanelFZText.Name = "PanelFZText"
        Me.PanelFZText.Size = New System.Drawing.Size(637, 237)
        Me.PanelFZText.TabIndex = 28
        '
        'rtbFZDesc
        '
        Me.rtbFZDesc.Location = New System.Drawing.Point(19, 26)
        Me.rtbFZDesc.Name = "rtbFZDesc"
        Me.rtbFZDesc.Size = New System.Drawing.Size(594, 66)
        Me.rtbFZDesc.TabIndex = 7
        Me.rtbFZDesc.Text = ""
        '
        'lblFZSevere
        '
        Me.lblFZSevere.Location = New System.Drawing.Point(16, 118)
        Me.lblFZSevere.Name = "lblFZSevere"
        Me.lblFZSevere.Size = New System.Drawing.Size(152, 16)
        Me.lblFZSevere.TabIndex = 6
        Me.lblFZSevere.Text = "Severe"
        '
        'lblFZCaution
        '
        Me.lblFZCaution.Location = New System.Drawing.Point(333, 118)
        Me.lblFZCaution.Name = "lblFZCaution"
        Me.lblFZCaution.Size = New System.Drawing.Size(152, 16)
        Me.lblFZCaution.TabIndex = 5
        Me.lblFZCaution.Text = "Caution"
        '
        'rtbFZSevere
        '
        Me.rtbFZSevere.Location = New System.Drawing.Point(19, 136)
        Me.rtbFZSevere.Name = "rtbFZSevere"
        Me.rtbFZSevere.Size = New System.Drawing.Size(277, 94)
        Me.rtbFZSevere.TabIndex = 4
        Me.rtbFZSevere.Text = ""
        '
        'rtbFZCaution
        '
        Me.rtbFZCaution.Location = New System.Drawing.Point(336, 136)
        Me.rtbFZCaution.Name = "rtbFZCaution"
        Me.rtbFZCaution.Size = New System.Drawing.Size(277, 93)
        Me.rtbFZCaution.TabIndex = 3
        Me.rtbFZCaution.Text = ""
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(245, 98)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(152, 16)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "Faultzone Recomendations"
        '
        'lblFZDesc
        '
        Me.lblFZDesc.Location = New System.Drawing.Point(16, 7)
        Me.lblFZDesc.Name = "lblFZDesc"
        Me.lblFZDesc.Size = New System.Drawing.Size(120, 16)
        Me.lblFZDesc.TabIndex = 0
        Me.lblFZDesc.Text = "Faultzone Description"
        '
        'tpMloc
        '
        Me.tpMloc.Controls.Add(Me.PanelMlocList)
        Me.tpMloc.Controls.Add(Me.PanelMlocText)
        Me.tpMloc.Location = New System.Drawing.Point(4, 22)
        Me.tpMloc.Name = "tpMloc"
        Me.tpMloc.Size = New System.Drawing.Size(637, 576)
        Me.tpMloc.TabIndex = 2
        Me.tpMloc.Text = "Measurement Locations"
        '
        'PanelMlocList
        '
        Me.PanelMlocList.Controls.Add(Me.lvMlocDesc)
        Me.PanelMlocList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelMlocList.Location = New System.Drawing.Point(0, 0)
        Me.PanelMlocList.Name = "PanelMlocList"
        Me.PanelMlocList.Size = New System.Drawing.Size(637, 386)
        Me.PanelMlocList.TabIndex = 30
        '
        'lvMlocDesc
        '
        Me.lvMlocDesc.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3})
        Me.lvMlocDesc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvMlocDesc.FullRowSelect = True
        Me.lvMlocDesc.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvMlocDesc.HideSelection = False
        Me.lvMlocDesc.Location = New System.Drawing.Point(0, 0)
        Me.lvMlocDesc.MultiSelect = False
        Me.lvMlocDesc.Name = "lvMlocDesc"
        Me.lvMlocDesc.Size = New System.Drawing.Size(637, 386)
        Me.lvMlocDesc.TabIndex = 1
        Me.lvMlocDesc.UseCompatibleStateImageBehavior = False
        Me.lvMlocDesc.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Width = 1500
        '
        'PanelMlocText
        '
        Me.PanelMlocText.BackColor = System.Drawing.SystemColors.Control
        Me.PanelMlocText.Controls.Add(Me.rtbMlocDesc)
        Me.PanelMlocText.Controls.Add(Me.lblMlocDesc)
        Me.PanelMlocText.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelMlocText.Location = New System.Drawing.Point(0, 386)
        Me.PanelMlocText.Name = "PanelMlocText"
        Me.PanelMlocText.Size = New System.Drawing.Size(637, 190)
        Me.PanelMlocText.TabIndex = 29
        '
        'rtbMlocDesc
        '
        Me.rtbMlocDesc.Location = New System.Drawing.Point(19, 35)
        Me.rtbMlocDesc.Name = "rtbMlocDesc"
        Me.rtbMlocDesc.Size = New System.Drawing.Size(597, 132)
        Me.rtbMlocDesc.TabIndex = 2
        Me.rtbMlocDesc.Text = ""
        '
        'lblMlocDesc
        '
        Me.lblMlocDesc.Location = New System.Drawing.Point(16, 16)
        Me.lblMlocDesc.Name = "lblMlocDesc"
        Me.lblMlocDesc.Size = New System.Drawing.Size(184, 16)
        Me.lblMlocDesc.TabIndex = 1
        Me.lblMlocDesc.Text = "Measurement Location Description"
        '
        'tpAssets
        '
        Me.tpAssets.Controls.Add(Me.pnlAssets)
        Me.tpAssets.Location = New System.Drawing.Point(4, 22)
        Me.tpAssets.Name = "tpAssets"
        Me.tpAssets.Size = New System.Drawing.Size(637, 576)
        Me.tpAssets.TabIndex = 3
        Me.tpAssets.Text = "Assets"
        '
        'pnlAssets
        '
        Me.pnlAssets.Controls.Add(Me.pnlAssetList)
        Me.pnlAssets.Controls.Add(Me.pnlAssetControls)
        Me.pnlAssets.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlAssets.Location = New System.Drawing.Point(0, 0)
        Me.pnlAssets.Name = "pnlAssets"
        Me.pnlAssets.Size = New System.Drawing.Size(637, 576)
        Me.pnlAssets.TabIndex = 0
        '
        'pnlAssetList
        '
        Me.pnlAssetList.Controls.Add(Me.lvAssetList)
        Me.pnlAssetList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlAssetList.Location = New System.Drawing.Point(0, 0)
        Me.pnlAssetList.Name = "pnlAssetList"
        Me.pnlAssetList.Size = New System.Drawing.Size(637, 476)
        Me.pnlAssetList.TabIndex = 1
        '
        'lvAssetList
        '
        Me.lvAssetList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvAssetList.FullRowSelect = True
        Me.lvAssetList.HideSelection = False
        Me.lvAssetList.Location = New System.Drawing.Point(0, 0)
        Me.lvAssetList.Name = "lvAssetList"
        Me.lvAssetList.Size = New System.Drawing.Size(637, 476)
        Me.lvAssetList.TabIndex = 1
        Me.lvAssetList.UseCompatibleStateImageBehavior = False
        Me.lvAssetList.View = System.Windows.Forms.View.Details
        '
        'pnlAssetControls
        '
        Me.pnlAssetControls.Controls.Add(Me.ButtonResetAssetAA)
        Me.pnlAssetControls.Controls.Add(Me.ButtonResetAssetTS)
        Me.pnlAssetControls.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlAssetControls.Location = New System.Drawing.Point(0, 476)
        Me.pnlAssetControls.Name = "pnlAssetControls"
        Me.pnlAssetControls.Size = New System.Drawing.Size(637, 100)
        Me.pnlAssetControls.TabIndex = 0
        '
        'ButtonResetAssetAA
        '
        Me.ButtonResetAssetAA.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonResetAssetAA.Location = New System.Drawing.Point(19, 15)
        Me.ButtonResetAssetAA.Name = "ButtonResetAssetAA"
        Me.ButtonResetAssetAA.Size = New System.Drawing.Size(148, 37)
        Me.ButtonResetAssetAA.TabIndex = 9
        Me.ButtonResetAssetAA.Tag = ""
        Me.ButtonResetAssetAA.Text = "Reset Warning Settings"
        '
        'ButtonResetAssetTS
        '
        Me.ButtonResetAssetTS.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonResetAssetTS.Location = New System.Drawing.Point(19, 60)
        Me.ButtonResetAssetTS.Name = "ButtonResetAssetTS"
        Me.ButtonResetAssetTS.Size = New System.Drawing.Size(148, 37)
        Me.ButtonResetAssetTS.TabIndex = 10
        Me.ButtonResetAssetTS.Tag = ""
        Me.ButtonResetAssetTS.Text = "Reset Test Setup"
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Width = 1500
        '
        'modelSettingsSC
        '
        Me.modelSettingsSC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.modelSettingsSC.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.modelSettingsSC.IsSplitterFixed = True
        Me.modelSettingsSC.Location = New System.Drawing.Point(0, 0)
        Me.modelSettingsSC.Name = "modelSettingsSC"
        Me.modelSettingsSC.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'modelSettingsSC.Panel1
        '
        Me.modelSettingsSC.Panel1.Controls.Add(Me.TabControl2)
        '
        'modelSettingsSC.Panel2
        '
        Me.modelSettingsSC.Panel2.Controls.Add(Me.PanelButtons)
        Me.modelSettingsSC.Size = New System.Drawing.Size(645, 646)
        Me.modelSettingsSC.SplitterDistance = 604
        Me.modelSettingsSC.SplitterWidth = 2
        Me.modelSettingsSC.TabIndex = 13
        '
        'bodySC
        '
        Me.bodySC.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.bodySC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bodySC.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.bodySC.IsSplitterFixed = True
        Me.bodySC.Location = New System.Drawing.Point(0, 0)
        Me.bodySC.Name = "bodySC"
        '
        'bodySC.Panel1
        '
        Me.bodySC.Panel1.Controls.Add(Me.TabControl1)
        '
        'bodySC.Panel2
        '
        Me.bodySC.Panel2.Controls.Add(Me.modelSettingsSC)
        Me.bodySC.Size = New System.Drawing.Size(851, 650)
        Me.bodySC.SplitterDistance = 200
        Me.bodySC.SplitterWidth = 2
        Me.bodySC.TabIndex = 14
        '
        'containerSC
        '
        Me.containerSC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.containerSC.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.containerSC.IsSplitterFixed = True
        Me.containerSC.Location = New System.Drawing.Point(0, 0)
        Me.containerSC.Name = "containerSC"
        Me.containerSC.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'containerSC.Panel1
        '
        Me.containerSC.Panel1.Controls.Add(Me.topPanel)
        '
        'containerSC.Panel2
        '
        Me.containerSC.Panel2.Controls.Add(Me.bodySC)
        Me.containerSC.Size = New System.Drawing.Size(851, 727)
        Me.containerSC.SplitterDistance = 73
        Me.containerSC.TabIndex = 15
        '
        'FormManageModels
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(851, 727)
        Me.Controls.Add(Me.containerSC)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(867, 557)
        Me.Name = "FormManageModels"
        Me.Text = "Manage Models"
        Me.topPanel.ResumeLayout(False)
        Me.topPanel.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPageModels.ResumeLayout(False)
        Me.PanelButtons.ResumeLayout(False)
        Me.TabControl2.ResumeLayout(False)
        Me.tpAA.ResumeLayout(False)
        Me.aaSC.Panel1.ResumeLayout(False)
        Me.aaSC.Panel2.ResumeLayout(False)
        Me.aaSC.ResumeLayout(False)
        Me.PanelAALevels.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.tpTS.ResumeLayout(False)
        Me.testSetupSC.Panel1.ResumeLayout(False)
        Me.testSetupSC.Panel2.ResumeLayout(False)
        Me.testSetupSC.ResumeLayout(False)
        Me.testSetupBottomSC.Panel1.ResumeLayout(False)
        Me.testSetupBottomSC.Panel2.ResumeLayout(False)
        Me.testSetupBottomSC.ResumeLayout(False)
        Me.testLocationPanel.ResumeLayout(False)
        Me.tpFZ.ResumeLayout(False)
        Me.PanelFZList.ResumeLayout(False)
        Me.PanelFZText.ResumeLayout(False)
        Me.tpMloc.ResumeLayout(False)
        Me.PanelMlocList.ResumeLayout(False)
        Me.PanelMlocText.ResumeLayout(False)
        Me.tpAssets.ResumeLayout(False)
        Me.pnlAssets.ResumeLayout(False)
        Me.pnlAssetList.ResumeLayout(False)
        Me.pnlAssetControls.ResumeLayout(False)
        Me.modelSettingsSC.Panel1.ResumeLayout(False)
        Me.modelSettingsSC.Panel2.ResumeLayout(False)
        Me.modelSettingsSC.ResumeLayout(False)
        Me.bodySC.Panel1.ResumeLayout(False)
        Me.bodySC.Panel2.ResumeLayout(False)
        Me.bodySC.ResumeLayout(False)
        Me.containerSC.Panel1.ResumeLayout(False)
        Me.containerSC.Panel2.ResumeLayout(False)
        Me.containerSC.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
