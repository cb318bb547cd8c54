' Builds a template-management window and takes setup values from its caller. InitializeComponent
' nests three split containers: a header with a toolbar, the template name and read-only creation
' fields; a tree view; and a tab set holding alert and alarm threshold boxes, list-and-text tabs
' and an asset list, above the Cancel, Ok and Assign buttons. The properties below store the
' caller's values in private fields.
Imports System.ComponentModel
Imports belmemex.data
Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormManageTemplates
    Inherits Global.belmemex.util.BelmemexForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormManageTemplates))
        Me.ToolBar1 = New System.Windows.Forms.ToolBar()
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton2 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton3 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton4 = New System.Windows.Forms.ToolBarButton()
        Me.TextBoxTemplateName = New System.Windows.Forms.TextBox()
        Me.LabelTemplateName = New System.Windows.Forms.Label()
        Me.TextBoxDateCreated = New System.Windows.Forms.TextBox()
        Me.LabelDateCreated = New System.Windows.Forms.Label()
        Me.TextBoxCreatedBy = New System.Windows.Forms.TextBox()
        Me.LabelCreatedBy = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPageTemplates = New System.Windows.Forms.TabPage()
        Me.TreeViewLeft = New System.Windows.Forms.TreeView()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonAssign = New System.Windows.Forms.Button()
        Me.ButtonOk = New System.Windows.Forms.Button()
        Me.TabControl2 = New System.Windows.Forms.TabControl()
        Me.tpAA = New System.Windows.Forms.TabPage()
        Me.PanelAATabControl = New System.Windows.Forms.Panel()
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
        Me.containerSC = New System.Windows.Forms.SplitContainer()
        Me.bodySC = New System.Windows.Forms.SplitContainer()
        Me.templateSettingsSC = New System.Windows.Forms.SplitContainer()
        Me.TabControl1.SuspendLayout()
        Me.TabPageTemplates.SuspendLayout()
        Me.TabControl2.SuspendLayout()
        Me.tpAA.SuspendLayout()
        Me.PanelAALevels.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.tpFZ.SuspendLayout()
        Me.PanelFZList.SuspendLayout()
        Me.PanelFZText.SuspendLayout()
        Me.tpMloc.SuspendLayout()
        Me.PanelMlocList.SuspendLayout()
        Me.PanelMlocText.SuspendLayout()
        Me.tpAssets.SuspendLayout()
        Me.pnlAssets.SuspendLayout()
        Me.pnlAssetList.SuspendLayout()
        CType(Me.containerSC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.containerSC.Panel1.SuspendLayout()
        Me.containerSC.Panel2.SuspendLayout()
        Me.containerSC.SuspendLayout()
        CType(Me.bodySC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.bodySC.Panel1.SuspendLayout()
        Me.bodySC.Panel2.SuspendLayout()
        Me.bodySC.SuspendLayout()
        CType(Me.templateSettingsSC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.templateSettingsSC.Panel1.SuspendLayout()
        Me.templateSettingsSC.Panel2.SuspendLayout()
        Me.templateSettingsSC.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolBar1
        '
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.ToolBarButton1, Me.ToolBarButton2, Me.ToolBarButton3, Me.ToolBarButton4})
        resources.ApplyResources(Me.ToolBar1, "ToolBar1")
        Me.ToolBar1.CausesValidation = False
        Me.ToolBar1.Name = "ToolBar1"
        '
        'ToolBarButton1
        '
        Me.ToolBarButton1.Name = "ToolBarButton1"
        resources.ApplyResources(Me.ToolBarButton1, "ToolBarButton1")
        '
        'ToolBarButton2
        '
        Me.ToolBarButton2.Name = "ToolBarButton2"
        resources.ApplyResources(Me.ToolBarButton2, "ToolBarButton2")
        '
        'ToolBarButton3
        '
        Me.ToolBarButton3.Name = "ToolBarButton3"
        resources.ApplyResources(Me.ToolBarButton3, "ToolBarButton3")
        '
        'ToolBarButton4
        '
        Me.ToolBarButton4.Name = "ToolBarButton4"
        resources.ApplyResources(Me.ToolBarButton4, "ToolBarButton4")
        '
        'TextBoxTemplateName
        '
        resources.ApplyResources(Me.TextBoxTemplateName, "TextBoxTemplateName")
        Me.TextBoxTemplateName.Name = "TextBoxTemplateName"
        '
        'LabelTemplateName
        '
        resources.ApplyResources(Me.LabelTemplateName, "LabelTemplateName")
        Me.LabelTemplateName.Name = "LabelTemplateName"
        '
        'TextBoxDateCreated
        '
        resources.ApplyResources(Me.TextBoxDateCreated, "TextBoxDateCreated")
        Me.TextBoxDateCreated.Name = "TextBoxDateCreated"
        Me.TextBoxDateCreated.ReadOnly = True
        '
        'LabelDateCreated
        '
        resources.ApplyResources(Me.LabelDateCreated, "LabelDateCreated")
        Me.LabelDateCreated.Name = "LabelDateCreated"
        '
        'TextBoxCreatedBy
        '
        resources.ApplyResources(Me.TextBoxCreatedBy, "TextBoxCreatedBy")
        Me.TextBoxCreatedBy.Name = "TextBoxCreatedBy"
        Me.TextBoxCreatedBy.ReadOnly = True
        '
        'LabelCreatedBy
        '
        resources.ApplyResources(Me.LabelCreatedBy, "LabelCreatedBy")
        Me.LabelCreatedBy.Name = "LabelCreatedBy"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPageTemplates)
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'TabPageTemplates
        '
        Me.TabPageTemplates.Controls.Add(Me.TreeViewLeft)
        resources.ApplyResources(Me.TabPageTemplates, "TabPageTemplates")
        Me.TabPageTemplates.Name = "TabPageTemplates"
        '
        'TreeViewLeft
        '
        resources.ApplyResources(Me.TreeViewLeft, "TreeViewLeft")
        Me.TreeViewLeft.HideSelection = False
        Me.TreeViewLeft.Name = "TreeViewLeft"
        '
        'ButtonCancel
        '
        resources.ApplyResources(Me.ButtonCancel, "ButtonCancel")
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Tag = ""
        '
        'ButtonAssign
        '
        resources.ApplyResources(Me.ButtonAssign, "ButtonAssign")
        Me.ButtonAssign.Name = "ButtonAssign"
        Me.ButtonAssign.Tag = ""
        '
        'ButtonOk
        '
        resources.ApplyResources(Me.ButtonOk, "ButtonOk")
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Tag = ""
        '
        'TabControl2
        '
        Me.TabControl2.Controls.Add(Me.tpAA)
        Me.TabControl2.Controls.Add(Me.tpFZ)
        Me.TabControl2.Controls.Add(Me.tpMloc)
        Me.TabControl2.Controls.Add(Me.tpAssets)
        resources.ApplyResources(Me.TabControl2, "TabControl2")
        Me.TabControl2.Name = "TabControl2"
        Me.TabControl2.SelectedIndex = 0
        '
        'tpAA
        '
        Me.tpAA.Controls.Add(Me.PanelAATabControl)
        Me.tpAA.Controls.Add(Me.PanelAALevels)
        resources.ApplyResources(Me.tpAA, "tpAA")
        Me.tpAA.Name = "tpAA"
        '
        'PanelAATabControl
        '
        resources.ApplyResources(Me.PanelAATabControl, "PanelAATabControl")
        Me.PanelAATabControl.Name = "PanelAATabControl"
        '
        'PanelAALevels
        '
        Me.PanelAALevels.BackColor = System.Drawing.SystemColors.Control
        Me.PanelAALevels.Controls.Add(Me.GroupBox1)
        Me.PanelAALevels.Controls.Add(Me.GroupBox2)
        resources.ApplyResources(Me.PanelAALevels, "PanelAALevels")
        Me.PanelAALevels.Name = "PanelAALevels"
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
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'LabelEu7
        '
        resources.ApplyResources(Me.LabelEu7, "LabelEu7")
        Me.LabelEu7.Name = "LabelEu7"
        '
        'LabelEu3
        '
        resources.ApplyResources(Me.LabelEu3, "LabelEu3")
        Me.LabelEu3.Name = "LabelEu3"
        '
        'LabelEu8
        '
        resources.ApplyResources(Me.LabelEu8, "LabelEu8")
        Me.LabelEu8.Name = "LabelEu8"
        '
        'LabelEu4
        '
        resources.ApplyResources(Me.LabelEu4, "LabelEu4")
        Me.LabelEu4.Name = "LabelEu4"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'TextBoxAlarmAbovePercent7
        '
        resources.ApplyResources(Me.TextBoxAlarmAbovePercent7, "TextBoxAlarmAbovePercent7")
        Me.TextBoxAlarmAbovePercent7.Name = "TextBoxAlarmAbovePercent7"
        '
        'TextBoxAlertAbovePercent3
        '
        resources.ApplyResources(Me.TextBoxAlertAbovePercent3, "TextBoxAlertAbovePercent3")
        Me.TextBoxAlertAbovePercent3.Name = "TextBoxAlertAbovePercent3"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'TextBoxAlarmBelowPercent8
        '
        resources.ApplyResources(Me.TextBoxAlarmBelowPercent8, "TextBoxAlarmBelowPercent8")
        Me.TextBoxAlarmBelowPercent8.Name = "TextBoxAlarmBelowPercent8"
        '
        'TextBoxAlertBelowPercent4
        '
        resources.ApplyResources(Me.TextBoxAlertBelowPercent4, "TextBoxAlertBelowPercent4")
        Me.TextBoxAlertBelowPercent4.Name = "TextBoxAlertBelowPercent4"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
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
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'LabelEu5
        '
        resources.ApplyResources(Me.LabelEu5, "LabelEu5")
        Me.LabelEu5.Name = "LabelEu5"
        '
        'LabelEu6
        '
        resources.ApplyResources(Me.LabelEu6, "LabelEu6")
        Me.LabelEu6.Name = "LabelEu6"
        '
        'LabelEu2
        '
        resources.ApplyResources(Me.LabelEu2, "LabelEu2")
        Me.LabelEu2.Name = "LabelEu2"
        '
        'LabelEu1
        '
        resources.ApplyResources(Me.LabelEu1, "LabelEu1")
        Me.LabelEu1.Name = "LabelEu1"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'TextBoxAlarmAbove5
        '
        resources.ApplyResources(Me.TextBoxAlarmAbove5, "TextBoxAlarmAbove5")
        Me.TextBoxAlarmAbove5.Name = "TextBoxAlarmAbove5"
        '
        'TextBoxAlertAbove1
        '
        resources.ApplyResources(Me.TextBoxAlertAbove1, "TextBoxAlertAbove1")
        Me.TextBoxAlertAbove1.Name = "TextBoxAlertAbove1"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'TextBoxAlarmBelow6
        '
        resources.ApplyResources(Me.TextBoxAlarmBelow6, "TextBoxAlarmBelow6")
        Me.TextBoxAlarmBelow6.Name = "TextBoxAlarmBelow6"
        '
        'TextBoxAlertBelow2
        '
        resources.ApplyResources(Me.TextBoxAlertBelow2, "TextBoxAlertBelow2")
        Me.TextBoxAlertBelow2.Name = "TextBoxAlertBelow2"
        '
        'LabelAlarm
        '
        resources.ApplyResources(Me.LabelAlarm, "LabelAlarm")
        Me.LabelAlarm.Name = "LabelAlarm"
        '
        'CautionLabel
        '
        resources.ApplyResources(Me.CautionLabel, "CautionLabel")
        Me.CautionLabel.Name = "CautionLabel"
        '
        'tpFZ
        '
        Me.tpFZ.Controls.Add(Me.PanelFZList)
        Me.tpFZ.Controls.Add(Me.PanelFZText)
        resources.ApplyResources(Me.tpFZ, "tpFZ")
        Me.tpFZ.Name = "tpFZ"
        '
        'PanelFZList
        '
        Me.PanelFZList.Controls.Add(Me.lvFZ)
        resources.ApplyResources(Me.PanelFZList, "PanelFZList")
        Me.PanelFZList.Name = "PanelFZList"
        '
        'lvFZ
        '
        Me.lvFZ.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2})
        resources.ApplyResources(Me.lvFZ, "lvFZ")
        Me.lvFZ.FullRowSelect = True
        Me.lvFZ.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvFZ.HideSelection = False
        Me.lvFZ.MultiSelect = False
        Me.lvFZ.Name = "lvFZ"
        Me.lvFZ.UseCompatibleStateImageBehavior = False
        Me.lvFZ.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader2
        '
        resources.ApplyResources(Me.ColumnHeader2, "ColumnHeader2")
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
        resources.ApplyResources(Me.PanelFZText, "PanelFZText")
        Me.PanelFZText.Name = "PanelFZText"
        '
        'rtbFZDesc
        '
        resources.ApplyResources(Me.rtbFZDesc, "rtbFZDesc")
        Me.rtbFZDesc.Name = "rtbFZDesc"
        '
        'lblFZSevere
        '
        resources.ApplyResources(Me.lblFZSevere, "lblFZSevere")
        Me.lblFZSevere.Name = "lblFZSevere"
        '
        'lblFZCaution
        '
        resources.ApplyResources(Me.lblFZCaution, "lblFZCaution")
        Me.lblFZCaution.Name = "lblFZCaution"
        '
        'rtbFZSevere
        '
        resources.ApplyResources(Me.rtbFZSevere, "rtbFZSevere")
        Me.rtbFZSevere.Name = "rtbFZSevere"
        '
        'rtbFZCaution
        '
        resources.ApplyResources(Me.rtbFZCaution, "rtbFZCaution")
        Me.rtbFZCaution.Name = "rtbFZCaution"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'lblFZDesc
        '
        resources.ApplyResources(Me.lblFZDesc, "lblFZDesc")
        Me.lblFZDesc.Name = "lblFZDesc"
        '
        'tpMloc
        '
        Me.tpMloc.Controls.Add(Me.PanelMlocList)
        Me.tpMloc.Controls.Add(Me.PanelMlocText)
        resources.ApplyResources(Me.tpMloc, "tpMloc")
        Me.tpMloc.Name = "tpMloc"
        '
        'PanelMlocList
        '
        Me.PanelMlocList.Controls.Add(Me.lvMlocDesc)
        resources.ApplyResources(Me.PanelMlocList, "PanelMlocList")
        Me.PanelMlocList.Name = "PanelMlocList"
        '
        'lvMlocDesc
        '
        Me.lvMlocDesc.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3})
        resources.ApplyResources(Me.lvMlocDesc, "lvMlocDesc")
        Me.lvMlocDesc.FullRowSelect = True
        Me.lvMlocDesc.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvMlocDesc.HideSelection = False
        Me.lvMlocDesc.MultiSelect = False
        Me.lvMlocDesc.Name = "lvMlocDesc"
        Me.lvMlocDesc.UseCompatibleStateImageBehavior = False
        Me.lvMlocDesc.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader3
        '
        resources.ApplyResources(Me.ColumnHeader3, "ColumnHeader3")
        '
        'PanelMlocText
        '
        Me.PanelMlocText.BackColor = System.Drawing.SystemColors.Control
        Me.PanelMlocText.Controls.Add(Me.rtbMlocDesc)
        Me.PanelMlocText.Controls.Add(Me.lblMlocDesc)
        resources.ApplyResources(Me.PanelMlocText, "PanelMlocText")
        Me.PanelMlocText.Name = "PanelMlocText"
        '
        'rtbMlocDesc
        '
        resources.ApplyResources(Me.rtbMlocDesc, "rtbMlocDesc")
        Me.rtbMlocDesc.Name = "rtbMlocDesc"
        '
        'lblMlocDesc
        '
        resources.ApplyResources(Me.lblMlocDesc, "lblMlocDesc")
        Me.lblMlocDesc.Name = "lblMlocDesc"
        '
        'tpAssets
        '
        Me.tpAssets.Controls.Add(Me.pnlAssets)
        resources.ApplyResources(Me.tpAssets, "tpAssets")
        Me.tpAssets.Name = "tpAssets"
        '
        'pnlAssets
        '
        Me.pnlAssets.Controls.Add(Me.pnlAssetList)
        Me.pnlAssets.Controls.Add(Me.pnlAssetControls)
        resources.ApplyResources(Me.pnlAssets, "pnlAssets")
        Me.pnlAssets.Name = "pnlAssets"
        '
        'pnlAssetList
        '
        Me.pnlAssetList.Controls.Add(Me.lvAssetList)
        resources.ApplyResources(Me.pnlAssetList, "pnlAssetList")
        Me.pnlAssetList.Name = "pnlAssetList"
        '
        'lvAssetList
        '
        resources.ApplyResources(Me.lvAssetList, "lvAssetList")
        Me.lvAssetList.FullRowSelect = True
        Me.lvAssetList.HideSelection = False
        Me.lvAssetList.Name = "lvAssetList"
        Me.lvAssetList.UseCompatibleStateImageBehavior = False
        Me.lvAssetList.View = System.Windows.Forms.View.Details
        '
        'pnlAssetControls
        '
        resources.ApplyResources(Me.pnlAssetControls, "pnlAssetControls")
        Me.pnlAssetControls.Name = "pnlAssetControls"
        '
        'containerSC
        '
        resources.ApplyResources(Me.containerSC, "containerSC")
        Me.containerSC.Name = "containerSC"
        '
        'containerSC.Panel1
        '
        Me.containerSC.Panel1.Controls.Add(Me.LabelCreatedBy)
        Me.containerSC.Panel1.Controls.Add(Me.ToolBar1)
        Me.containerSC.Panel1.Controls.Add(Me.TextBoxCreatedBy)
        Me.containerSC.Panel1.Controls.Add(Me.TextBoxTemplateName)
        Me.containerSC.Panel1.Controls.Add(Me.LabelDateCreated)
        Me.containerSC.Panel1.Controls.Add(Me.LabelTemplateName)
        Me.containerSC.Panel1.Controls.Add(Me.TextBoxDateCreated)
        '
        'containerSC.Panel2
        '
        Me.containerSC.Panel2.Controls.Add(Me.bodySC)
        '
        'bodySC
        '
        resources.ApplyResources(Me.bodySC, "bodySC")
        Me.bodySC.Name = "bodySC"
        '
        'bodySC.Panel1
        '
        Me.bodySC.Panel1.Controls.Add(Me.TabControl1)
        '
        'bodySC.Panel2
        '
        Me.bodySC.Panel2.Controls.Add(Me.templateSettingsSC)
        '
        'templateSettingsSC
        '
        resources.ApplyResources(Me.templateSettingsSC, "templateSettingsSC")
        Me.templateSettingsSC.Name = "templateSettingsSC"
        '
        'templateSettingsSC.Panel1
        '
        Me.templateSettingsSC.Panel1.Controls.Add(Me.TabControl2)
        '
        'templateSettingsSC.Panel2
        '
        Me.templateSettingsSC.Panel2.Controls.Add(Me.ButtonCancel)
        Me.templateSettingsSC.Panel2.Controls.Add(Me.ButtonOk)
        Me.templateSettingsSC.Panel2.Controls.Add(Me.ButtonAssign)
        '
        'FormManageTemplates
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.containerSC)
        Me.Name = "FormManageTemplates"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPageTemplates.ResumeLayout(False)
        Me.TabControl2.ResumeLayout(False)
        Me.tpAA.ResumeLayout(False)
        Me.PanelAALevels.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.tpFZ.ResumeLayout(False)
        Me.PanelFZList.ResumeLayout(False)
        Me.PanelFZText.ResumeLayout(False)
        Me.PanelFZText.PerformLayout()
        Me.tpMloc.ResumeLayout(False)
        Me.PanelMlocList.ResumeLayout(False)
        Me.PanelMlocText.ResumeLayout(False)
        Me.PanelMlocText.PerformLayout()
        Me.tpAssets.ResumeLayout(False)
        Me.pnlAssets.ResumeLayout(False)
        Me.pnlAssetList.ResumeLayout(False)
        Me.containerSC.Panel1.ResumeLayout(False)
        Me.containerSC.Panel1.PerformLayout()
        Me.containerSC.Panel2.ResumeLayout(False)
        CType(Me.containerSC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.containerSC.ResumeLayout(False)
        Me.bodySC.Panel1.ResumeLayout(False)
        Me.bodySC.Panel2.ResumeLayout(False)
        CType(Me.bodySC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.bodySC.ResumeLayout(False)
        Me.templateSettingsSC.Panel1.ResumeLayout(False)
        Me.templateSettingsSC.Panel2.ResumeLayout(False)
        CType(Me.templateSettingsSC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.templateSettingsSC.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Public Property asset_org_siteVal As String
        Get
            Return _assetOrgSiteVal
        End Get
        Set(value As String)
            _assetOrgSiteVal = value
        End Set
    End Property

    Public Property asset_UUIDVal As String
        Get
            Return _assetUUIDVal
        End Get
        Set(value As String)
            _assetUUIDVal = value
        End Set
    End Property

    Public WriteOnly Property set_external_template_id As String
        Set(value As String)
            _externalTemplateID = value
        End Set
    End Property

    Public WriteOnly Property set_external_asset_type As String
        Set(value As String)
            _externalAssetType = value
        End Set
    End Property

    Public Sub setOpenFormData(ByRef openFormData As Object)
        _openFormData = openFormData
    End Sub

    ''' <summary>
    ''' Writes through asset_UUIDVal, so both properties share one field.
    ''' </summary>
    Public WriteOnly Property asset_UUID As String
        Set(value As String)
            asset_UUIDVal = value
        End Set
    End Property

    ''' <summary>
    ''' Writes through asset_org_siteVal, so both properties share one field.
    ''' </summary>
    Public WriteOnly Property asset_org_site As String
        Set(value As String)
            asset_org_siteVal = value
        End Set
    End Property

    Public WriteOnly Property setAssetInterface As Object
        Set(value As Object)
            ' DirectCast throws InvalidCastException unless the value is an AssetInterface or
            ' Nothing.
            _assetInterface = DirectCast(value, AssetInterface)
        End Set
    End Property

End Class
End Namespace
