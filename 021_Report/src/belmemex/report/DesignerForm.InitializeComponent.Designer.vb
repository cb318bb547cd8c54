Namespace belmemex.report
Partial Public Class DesignerForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DesignerForm))
        Me.panelDesigner = New System.Windows.Forms.Panel()
        Me.tlbReport = New System.Windows.Forms.ToolBar()
        Me.tbbLine8 = New System.Windows.Forms.ToolBarButton()
        Me.tbbViewGrid = New System.Windows.Forms.ToolBarButton()
        Me.tbbReorderGroups = New System.Windows.Forms.ToolBarButton()
        Me.tbbEditScript = New System.Windows.Forms.ToolBarButton()
        Me.tbbLine9 = New System.Windows.Forms.ToolBarButton()
        Me.tbbBold = New System.Windows.Forms.ToolBarButton()
        Me.tbbItalic = New System.Windows.Forms.ToolBarButton()
        Me.tbbUnderline = New System.Windows.Forms.ToolBarButton()
        Me.tbbLine10 = New System.Windows.Forms.ToolBarButton()
        Me.tbbAlignLeft = New System.Windows.Forms.ToolBarButton()
        Me.tbbCenter = New System.Windows.Forms.ToolBarButton()
        Me.tbbAlignRight = New System.Windows.Forms.ToolBarButton()
        Me.tbbJustify = New System.Windows.Forms.ToolBarButton()
        Me.tbbLine11 = New System.Windows.Forms.ToolBarButton()
        Me.tbbBullets = New System.Windows.Forms.ToolBarButton()
        Me.tbbDecreaseIndent = New System.Windows.Forms.ToolBarButton()
        Me.tbbIncreaseIndent = New System.Windows.Forms.ToolBarButton()
        Me.imgReport = New System.Windows.Forms.ImageList(Me.components)
        Me.cmbFontSize = New System.Windows.Forms.ComboBox()
        Me.cmbFonts = New System.Windows.Forms.ComboBox()
        Me.cmbClassName = New System.Windows.Forms.ComboBox()
        Me.tlbLayout = New System.Windows.Forms.ToolBar()
        Me.tbbAlignToGrid = New System.Windows.Forms.ToolBarButton()
        Me.tbbLine1 = New System.Windows.Forms.ToolBarButton()
        Me.tbbAlignLefts = New System.Windows.Forms.ToolBarButton()
        Me.tbbAlignCenters = New System.Windows.Forms.ToolBarButton()
        Me.tbbAlignRights = New System.Windows.Forms.ToolBarButton()
        Me.tbbLine2 = New System.Windows.Forms.ToolBarButton()
        Me.tbbAlignTops = New System.Windows.Forms.ToolBarButton()
        Me.tbbAlignMiddles = New System.Windows.Forms.ToolBarButton()
        Me.tbbAlignBottoms = New System.Windows.Forms.ToolBarButton()
        Me.tbbLine3 = New System.Windows.Forms.ToolBarButton()
        Me.tbbMakeSameWidth = New System.Windows.Forms.ToolBarButton()
        Me.tbbSizeToGrid = New System.Windows.Forms.ToolBarButton()
        Me.tbbMakeSameHeight = New System.Windows.Forms.ToolBarButton()
        Me.tbbMakeSameSize = New System.Windows.Forms.ToolBarButton()
        Me.tbbLine4 = New System.Windows.Forms.ToolBarButton()
        Me.tbbMakeHorizSpaceEqual = New System.Windows.Forms.ToolBarButton()
        Me.tbbIncreaseHorizSpace = New System.Windows.Forms.ToolBarButton()
        Me.tbbDecreaseHorizSpace = New System.Windows.Forms.ToolBarButton()
        Me.tbbRemoveHorizSpace = New System.Windows.Forms.ToolBarButton()
        Me.tbbLine5 = New System.Windows.Forms.ToolBarButton()
        Me.tbbMakeVertSpaceEqual = New System.Windows.Forms.ToolBarButton()
        Me.tbbIncreaseVertSpace = New System.Windows.Forms.ToolBarButton()
        Me.tbbDecreaseVertSpace = New System.Windows.Forms.ToolBarButton()
        Me.tbbRemoveVertSpace = New System.Windows.Forms.ToolBarButton()
        Me.tbbLine6 = New System.Windows.Forms.ToolBarButton()
        Me.tbbCenterHoriz = New System.Windows.Forms.ToolBarButton()
        Me.tbbCenterVert = New System.Windows.Forms.ToolBarButton()
        Me.tbbLine7 = New System.Windows.Forms.ToolBarButton()
        Me.tbbBringToFront = New System.Windows.Forms.ToolBarButton()
        Me.tbbSendToBack = New System.Windows.Forms.ToolBarButton()
        Me.imgLayout = New System.Windows.Forms.ImageList(Me.components)
        Me.panelTools = New System.Windows.Forms.Panel()
        Me.tlbARToolbox = New System.Windows.Forms.ToolBar()
        Me.tbbPointer = New System.Windows.Forms.ToolBarButton()
        Me.tbbLabel = New System.Windows.Forms.ToolBarButton()
        Me.tbbTextBox = New System.Windows.Forms.ToolBarButton()
        Me.tbbCheckBox = New System.Windows.Forms.ToolBarButton()
        Me.tbbPicture = New System.Windows.Forms.ToolBarButton()
        Me.tbbShape = New System.Windows.Forms.ToolBarButton()
        Me.tbbLine = New System.Windows.Forms.ToolBarButton()
        Me.tbbRichTextBox = New System.Windows.Forms.ToolBarButton()
        Me.tbbSubreport = New System.Windows.Forms.ToolBarButton()
        Me.tbbPageBreak = New System.Windows.Forms.ToolBarButton()
        Me.tbbBarcode = New System.Windows.Forms.ToolBarButton()
        Me.tbbChart = New System.Windows.Forms.ToolBarButton()
        Me.imgToolbox = New System.Windows.Forms.ImageList(Me.components)
        Me.lblActiveReports = New System.Windows.Forms.Label()
        Me.panelOptionsMain = New System.Windows.Forms.Panel()
        Me.PanelOptionsMiddle = New System.Windows.Forms.Panel()
        Me.TabbedGroupsOptions = New Crownwood.DotNetMagic.Controls.TabbedGroups()
        Me.PanelMOptionsSelectType = New System.Windows.Forms.Panel()
        Me.LinkLabelClearObject = New System.Windows.Forms.LinkLabel()
        Me.LinkLabelInsertLastMessage = New System.Windows.Forms.LinkLabel()
        Me.RadioButtonType5 = New System.Windows.Forms.RadioButton()
        Me.RadioButtonType4 = New System.Windows.Forms.RadioButton()
        Me.RadioButtonType3 = New System.Windows.Forms.RadioButton()
        Me.RadioButtonType2 = New System.Windows.Forms.RadioButton()
        Me.PanelMOptionsHeader = New System.Windows.Forms.Panel()
        Me.CheckBoxFullLine = New System.Windows.Forms.CheckBox()
        Me.LabelHeaderComboSelection = New System.Windows.Forms.Label()
        Me.ComboBoxHeaderComboSelection = New System.Windows.Forms.ComboBox()
        Me.TextBoxEditHeaderValue = New System.Windows.Forms.TextBox()
        Me.LabelEditHeaderValue = New System.Windows.Forms.Label()
        Me.TextBoxEditHeaderCaption = New System.Windows.Forms.TextBox()
        Me.LabelEditHeaderCaption = New System.Windows.Forms.Label()
        Me.LinkLabelApply = New System.Windows.Forms.LinkLabel()
        Me.PanelMOptionsTextBox = New System.Windows.Forms.Panel()
        Me.PanelRichTextboxControls = New System.Windows.Forms.Panel()
        Me.RichTextBoxShared = New System.Windows.Forms.RichTextBox()
        Me.ToolBarRichTextBox = New System.Windows.Forms.ToolBar()
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton2 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton3 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton4 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton5 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButtonBold = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButtonItalic = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButtonUnderline = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton9 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton10 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton11 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton12 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton13 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton14 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton15 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton16 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton17 = New System.Windows.Forms.ToolBarButton()
        Me.PanelCommentHeight = New System.Windows.Forms.Panel()
        Me.NumericUpDownTextAreaHeight = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PanelEditTextBoxTop = New System.Windows.Forms.Panel()
        Me.LinkLableEditTextBoxInsertNote = New System.Windows.Forms.LinkLabel()
        Me.PanelMOptionsImageProperty = New System.Windows.Forms.Panel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.RadioButtonEditPictureClip = New System.Windows.Forms.RadioButton()
        Me.RadioButtonEditPictureZoom = New System.Windows.Forms.RadioButton()
        Me.RadioButtonEditPictureStretch = New System.Windows.Forms.RadioButton()
        Me.PanelOptionsBottom = New System.Windows.Forms.Panel()
        Me.PanelMOptionsPictureType = New System.Windows.Forms.Panel()
        Me.RadioButtonFromNameplate = New System.Windows.Forms.RadioButton()
        Me.LinkLabelInsertNameplate = New System.Windows.Forms.LinkLabel()
        Me.LinkLabelResetObject = New System.Windows.Forms.LinkLabel()
        Me.ComboBoxAvailable = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ComboBoxDate = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ComboBoxType = New System.Windows.Forms.ComboBox()
        Me.ComboBoxSection = New System.Windows.Forms.ComboBox()
        Me.ComboBoxTest = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.RadioButtonFromData = New System.Windows.Forms.RadioButton()
        Me.RadioButtonFromFile = New System.Windows.Forms.RadioButton()
        Me.LinkLabelOpenObject = New System.Windows.Forms.LinkLabel()
        Me.LinkLabelInsertObject = New System.Windows.Forms.LinkLabel()
        Me.LinkLabelEditChartInsertPicture = New System.Windows.Forms.LinkLabel()
        Me.TabControlDesignerPages = New Crownwood.DotNetMagic.Controls.TabControl()
        Me.TabPage1 = New Crownwood.DotNetMagic.Controls.TabPage()
        Me.TabControlOptionsRight = New Crownwood.DotNetMagic.Controls.TabControl()
        Me.Options = New Crownwood.DotNetMagic.Controls.TabPage()
        Me.Design = New Crownwood.DotNetMagic.Controls.TabPage()
        Me.PanelPropertiesMain = New System.Windows.Forms.Panel()
        Me.sptProperties = New System.Windows.Forms.Splitter()
        Me.panelReportContents = New System.Windows.Forms.Panel()
        Me.pgMain = New System.Windows.Forms.PropertyGrid()
        Me.panelProperties = New System.Windows.Forms.Panel()
        Me.ardReportExplorer = New GrapeCity.ActiveReports.Design.ReportExplorer.ReportExplorer()
        Me.sptDesigner = New System.Windows.Forms.Splitter()
        Me.mnuMain = New System.Windows.Forms.MainMenu(Me.components)
        Me.mnuFile = New System.Windows.Forms.MenuItem()
        Me.mnuPrintPreview = New System.Windows.Forms.MenuItem()
        Me.mnuSep1 = New System.Windows.Forms.MenuItem()
        Me.mnuLoadLayout = New System.Windows.Forms.MenuItem()
        Me.mnuSaveLayout = New System.Windows.Forms.MenuItem()
        Me.mnuSep2 = New System.Windows.Forms.MenuItem()
        Me.mnuPageSetup = New System.Windows.Forms.MenuItem()
        Me.mnuSep3 = New System.Windows.Forms.MenuItem()
        Me.mnuExit = New System.Windows.Forms.MenuItem()
        Me.TabControlOptionsLeft = New Crownwood.DotNetMagic.Controls.TabControl()
        Me.TabPageDesignTools = New Crownwood.DotNetMagic.Controls.TabPage()
        Me.PanelTopUserControls = New System.Windows.Forms.Panel()
        Me.PanelTopCurrentSelection = New System.Windows.Forms.Panel()
        Me.rtfCurrentSelection = New System.Windows.Forms.RichTextBox()
        Me.PanelTopRptdetails = New System.Windows.Forms.Panel()
        Me.rtfRepDetails = New System.Windows.Forms.RichTextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.PanelToolbarPages = New System.Windows.Forms.Panel()
        Me.ButtonInsert11 = New Crownwood.DotNetMagic.Controls.ButtonWithStyle()
        Me.ButtonInsert22 = New Crownwood.DotNetMagic.Controls.ButtonWithStyle()
        Me.ButtonInsert12 = New Crownwood.DotNetMagic.Controls.ButtonWithStyle()
        Me.ButtonInsert10 = New Crownwood.DotNetMagic.Controls.ButtonWithStyle()
        Me.ButtonRemovePage = New Crownwood.DotNetMagic.Controls.ButtonWithStyle()
        Me._isDefaultCB = New System.Windows.Forms.CheckBox()
        Me.LabelInsertPage = New System.Windows.Forms.Label()
        Me.ButtonInsert21 = New Crownwood.DotNetMagic.Controls.ButtonWithStyle()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.ImageListTemplates = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolBarButton6 = New System.Windows.Forms.ToolBarButton()
        Me.panelDesigner.SuspendLayout()
        Me.panelTools.SuspendLayout()
        Me.panelOptionsMain.SuspendLayout()
        Me.PanelOptionsMiddle.SuspendLayout()
        CType(Me.TabbedGroupsOptions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelMOptionsSelectType.SuspendLayout()
        Me.PanelMOptionsHeader.SuspendLayout()
        Me.PanelMOptionsTextBox.SuspendLayout()
        Me.PanelRichTextboxControls.SuspendLayout()
        Me.PanelCommentHeight.SuspendLayout()
        CType(Me.NumericUpDownTextAreaHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelEditTextBoxTop.SuspendLayout()
        Me.PanelMOptionsImageProperty.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.PanelMOptionsPictureType.SuspendLayout()
        Me.TabControlDesignerPages.SuspendLayout()
        Me.TabControlOptionsRight.SuspendLayout()
        Me.PanelPropertiesMain.SuspendLayout()
        Me.panelReportContents.SuspendLayout()
        Me.panelProperties.SuspendLayout()
        Me.TabControlOptionsLeft.SuspendLayout()
        Me.PanelTopUserControls.SuspendLayout()
        Me.PanelTopCurrentSelection.SuspendLayout()
        Me.PanelTopRptdetails.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.PanelToolbarPages.SuspendLayout()
        Me.SuspendLayout()
        '
        'panelDesigner
        '
        Me.panelDesigner.Controls.Add(Me.tlbReport)
        Me.panelDesigner.Controls.Add(Me.cmbFontSize)
        Me.panelDesigner.Controls.Add(Me.cmbFonts)
        Me.panelDesigner.Controls.Add(Me.cmbClassName)
        Me.panelDesigner.Controls.Add(Me.tlbLayout)
        resources.ApplyResources(Me.panelDesigner, "panelDesigner")
        Me.panelDesigner.Name = "panelDesigner"
        '
        'tlbReport
        '
        resources.ApplyResources(Me.tlbReport, "tlbReport")
        Me.tlbReport.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbbLine8, Me.tbbViewGrid, Me.tbbReorderGroups, Me.tbbEditScript, Me.tbbLine9, Me.tbbBold, Me.tbbItalic, Me.tbbUnderline, Me.tbbLine10, Me.tbbAlignLeft, Me.tbbCenter, Me.tbbAlignRight, Me.tbbJustify, Me.tbbLine11, Me.tbbBullets, Me.tbbDecreaseIndent, Me.tbbIncreaseIndent})
        Me.tlbReport.ImageList = Me.imgReport
        Me.tlbReport.Name = "tlbReport"
        '
        'tbbLine8
        '
        Me.tbbLine8.Name = "tbbLine8"
        Me.tbbLine8.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbViewGrid
        '
        resources.ApplyResources(Me.tbbViewGrid, "tbbViewGrid")
        Me.tbbViewGrid.Name = "tbbViewGrid"
        Me.tbbViewGrid.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.tbbViewGrid.Tag = "ViewGrid"
        '
        'tbbReorderGroups
        '
        resources.ApplyResources(Me.tbbReorderGroups, "tbbReorderGroups")
        Me.tbbReorderGroups.Name = "tbbReorderGroups"
        Me.tbbReorderGroups.Tag = "ReorderGroups"
        '
        'tbbEditScript
        '
        resources.ApplyResources(Me.tbbEditScript, "tbbEditScript")
        Me.tbbEditScript.Name = "tbbEditScript"
        Me.tbbEditScript.Tag = "EditScript"
        '
        'tbbLine9
        '
        Me.tbbLine9.Name = "tbbLine9"
        Me.tbbLine9.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbBold
        '
        resources.ApplyResources(Me.tbbBold, "tbbBold")
        Me.tbbBold.Name = "tbbBold"
        Me.tbbBold.Tag = "Bold"
        '
        'tbbItalic
        '
        resources.ApplyResources(Me.tbbItalic, "tbbItalic")
        Me.tbbItalic.Name = "tbbItalic"
        Me.tbbItalic.Tag = "Italic"
        '
        'tbbUnderline
        '
        resources.ApplyResources(Me.tbbUnderline, "tbbUnderline")
        Me.tbbUnderline.Name = "tbbUnderline"
        Me.tbbUnderline.Tag = "Underline"
        '
        'tbbLine10
        '
        Me.tbbLine10.Name = "tbbLine10"
        Me.tbbLine10.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbAlignLeft
        '
        resources.ApplyResources(Me.tbbAlignLeft, "tbbAlignLeft")
        Me.tbbAlignLeft.Name = "tbbAlignLeft"
        Me.tbbAlignLeft.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.tbbAlignLeft.Tag = "AlignLeft"
        '
        'tbbCenter
        '
        resources.ApplyResources(Me.tbbCenter, "tbbCenter")
        Me.tbbCenter.Name = "tbbCenter"
        Me.tbbCenter.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.tbbCenter.Tag = "Center"
        '
        'tbbAlignRight
        '
        resources.ApplyResources(Me.tbbAlignRight, "tbbAlignRight")
        Me.tbbAlignRight.Name = "tbbAlignRight"
        Me.tbbAlignRight.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.tbbAlignRight.Tag = "AlignRight"
        '
        'tbbJustify
        '
        resources.ApplyResources(Me.tbbJustify, "tbbJustify")
        Me.tbbJustify.Name = "tbbJustify"
        Me.tbbJustify.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.tbbJustify.Tag = "Justify"
        '
        'tbbLine11
        '
        Me.tbbLine11.Name = "tbbLine11"
        Me.tbbLine11.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbBullets
        '
        resources.ApplyResources(Me.tbbBullets, "tbbBullets")
        Me.tbbBullets.Name = "tbbBullets"
        Me.tbbBullets.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.tbbBullets.Tag = "Bullets"
        '
        'tbbDecreaseIndent
        '
        resources.ApplyResources(Me.tbbDecreaseIndent, "tbbDecreaseIndent")
        Me.tbbDecreaseIndent.Name = "tbbDecreaseIndent"
        Me.tbbDecreaseIndent.Tag = "DecreaseIndent"
        '
        'tbbIncreaseIndent
        '
        resources.ApplyResources(Me.tbbIncreaseIndent, "tbbIncreaseIndent")
        Me.tbbIncreaseIndent.Name = "tbbIncreaseIndent"
        Me.tbbIncreaseIndent.Tag = "IncreaseIndent"
        '
        'imgReport
        '
        Me.imgReport.ImageStream = CType(resources.GetObject("imgReport.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgReport.TransparentColor = System.Drawing.Color.Transparent
        Me.imgReport.Images.SetKeyName(0, "")
        Me.imgReport.Images.SetKeyName(1, "")
        Me.imgReport.Images.SetKeyName(2, "")
        Me.imgReport.Images.SetKeyName(3, "")
        Me.imgReport.Images.SetKeyName(4, "")
        Me.imgReport.Images.SetKeyName(5, "")
        Me.imgReport.Images.SetKeyName(6, "")
        Me.imgReport.Images.SetKeyName(7, "")
        Me.imgReport.Images.SetKeyName(8, "")
        Me.imgReport.Images.SetKeyName(9, "")
        Me.imgReport.Images.SetKeyName(10, "")
        Me.imgReport.Images.SetKeyName(11, "")
        Me.imgReport.Images.SetKeyName(12, "")
        '
        'cmbFontSize
        '
        resources.ApplyResources(Me.cmbFontSize, "cmbFontSize")
        Me.cmbFontSize.Name = "cmbFontSize"
        '
        'cmbFonts
        '
        resources.ApplyResources(Me.cmbFonts, "cmbFonts")
        Me.cmbFonts.Name = "cmbFonts"
        '
        'cmbClassName
        '
        resources.ApplyResources(Me.cmbClassName, "cmbClassName")
        Me.cmbClassName.Name = "cmbClassName"
        '
        'tlbLayout
        '
        resources.ApplyResources(Me.tlbLayout, "tlbLayout")
        Me.tlbLayout.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbbAlignToGrid, Me.tbbLine1, Me.tbbAlignLefts, Me.tbbAlignCenters, Me.tbbAlignRights, Me.tbbLine2, Me.tbbAlignTops, Me.tbbAlignMiddles, Me.tbbAlignBottoms, Me.tbbLine3, Me.tbbMakeSameWidth, Me.tbbSizeToGrid, Me.tbbMakeSameHeight, Me.tbbMakeSameSize, Me.tbbLine4, Me.tbbMakeHorizSpaceEqual, Me.tbbIncreaseHorizSpace, Me.tbbDecreaseHorizSpace, Me.tbbRemoveHorizSpace, Me.tbbLine5, Me.tbbMakeVertSpaceEqual, Me.tbbIncreaseVertSpace, Me.tbbDecreaseVertSpace, Me.tbbRemoveVertSpace, Me.tbbLine6, Me.tbbCenterHoriz, Me.tbbCenterVert, Me.tbbLine7, Me.tbbBringToFront, Me.tbbSendToBack})
        Me.tlbLayout.ImageList = Me.imgLayout
        Me.tlbLayout.Name = "tlbLayout"
        '
        'tbbAlignToGrid
        '
        resources.ApplyResources(Me.tbbAlignToGrid, "tbbAlignToGrid")
        Me.tbbAlignToGrid.Name = "tbbAlignToGrid"
        Me.tbbAlignToGrid.Tag = "AlignToGrid"
        '
        'tbbLine1
        '
        Me.tbbLine1.Name = "tbbLine1"
        Me.tbbLine1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbAlignLefts
        '
        resources.ApplyResources(Me.tbbAlignLefts, "tbbAlignLefts")
        Me.tbbAlignLefts.Name = "tbbAlignLefts"
        Me.tbbAlignLefts.Tag = "AlignLefts"
        '
        'tbbAlignCenters
        '
        Me.tbbAlignCenters.Name = "tbbAlignCenters"
        Me.tbbAlignCenters.Tag = "AlignCenters"
        resources.ApplyResources(Me.tbbAlignCenters, "tbbAlignCenters")
        '
        'tbbAlignRights
        '
        resources.ApplyResources(Me.tbbAlignRights, "tbbAlignRights")
        Me.tbbAlignRights.Name = "tbbAlignRights"
        Me.tbbAlignRights.Tag = "AlignRights"
        '
        'tbbLine2
        '
        Me.tbbLine2.Name = "tbbLine2"
        Me.tbbLine2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbAlignTops
        '
        resources.ApplyResources(Me.tbbAlignTops, "tbbAlignTops")
        Me.tbbAlignTops.Name = "tbbAlignTops"
        Me.tbbAlignTops.Tag = "AlignTops"
        '
        'tbbAlignMiddles
        '
        resources.ApplyResources(Me.tbbAlignMiddles, "tbbAlignMiddles")
        Me.tbbAlignMiddles.Name = "tbbAlignMiddles"
        Me.tbbAlignMiddles.Tag = "AlignMiddles"
        '
        'tbbAlignBottoms
        '
        resources.ApplyResources(Me.tbbAlignBottoms, "tbbAlignBottoms")
        Me.tbbAlignBottoms.Name = "tbbAlignBottoms"
        Me.tbbAlignBottoms.Tag = "AlignBottoms"
        '
        'tbbLine3
        '
        Me.tbbLine3.Name = "tbbLine3"
        Me.tbbLine3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbMakeSameWidth
        '
        resources.ApplyResources(Me.tbbMakeSameWidth, "tbbMakeSameWidth")
        Me.tbbMakeSameWidth.Name = "tbbMakeSameWidth"
        Me.tbbMakeSameWidth.Tag = "MakeSameWidth"
        '
        'tbbSizeToGrid
        '
        resources.ApplyResources(Me.tbbSizeToGrid, "tbbSizeToGrid")
        Me.tbbSizeToGrid.Name = "tbbSizeToGrid"
        Me.tbbSizeToGrid.Tag = "SizeToGrid"
        '
        'tbbMakeSameHeight
        '
        resources.ApplyResources(Me.tbbMakeSameHeight, "tbbMakeSameHeight")
        Me.tbbMakeSameHeight.Name = "tbbMakeSameHeight"
        Me.tbbMakeSameHeight.Tag = "MakeSameHeight"
        '
        'tbbMakeSameSize
        '
        resources.ApplyResources(Me.tbbMakeSameSize, "tbbMakeSameSize")
        Me.tbbMakeSameSize.Name = "tbbMakeSameSize"
        Me.tbbMakeSameSize.Tag = "MakeSameSize"
        '
        'tbbLine4
        '
        Me.tbbLine4.Name = "tbbLine4"
        Me.tbbLine4.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbMakeHorizSpaceEqual
        '
        resources.ApplyResources(Me.tbbMakeHorizSpaceEqual, "tbbMakeHorizSpaceEqual")
        Me.tbbMakeHorizSpaceEqual.Name = "tbbMakeHorizSpaceEqual"
        Me.tbbMakeHorizSpaceEqual.Tag = "MakeHorizSpaceEqual"
        '
        'tbbIncreaseHorizSpace
        '
        resources.ApplyResources(Me.tbbIncreaseHorizSpace, "tbbIncreaseHorizSpace")
        Me.tbbIncreaseHorizSpace.Name = "tbbIncreaseHorizSpace"
        Me.tbbIncreaseHorizSpace.Tag = "IncreaseHorizSpace"
        '
        'tbbDecreaseHorizSpace
        '
        resources.ApplyResources(Me.tbbDecreaseHorizSpace, "tbbDecreaseHorizSpace")
        Me.tbbDecreaseHorizSpace.Name = "tbbDecreaseHorizSpace"
        Me.tbbDecreaseHorizSpace.Tag = "DecreaseHorizSpace"
        '
        'tbbRemoveHorizSpace
        '
        resources.ApplyResources(Me.tbbRemoveHorizSpace, "tbbRemoveHorizSpace")
        Me.tbbRemoveHorizSpace.Name = "tbbRemoveHorizSpace"
        Me.tbbRemoveHorizSpace.Tag = "RemoveHorizSpace"
        '
        'tbbLine5
        '
        Me.tbbLine5.Name = "tbbLine5"
        Me.tbbLine5.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbMakeVertSpaceEqual
        '
        resources.ApplyResources(Me.tbbMakeVertSpaceEqual, "tbbMakeVertSpaceEqual")
        Me.tbbMakeVertSpaceEqual.Name = "tbbMakeVertSpaceEqual"
        Me.tbbMakeVertSpaceEqual.Tag = "MakeVertSpaceEqual"
        '
        'tbbIncreaseVertSpace
        '
        resources.ApplyResources(Me.tbbIncreaseVertSpace, "tbbIncreaseVertSpace")
        Me.tbbIncreaseVertSpace.Name = "tbbIncreaseVertSpace"
        Me.tbbIncreaseVertSpace.Tag = "IncreaseVertSpace"
        '
        'tbbDecreaseVertSpace
        '
        resources.ApplyResources(Me.tbbDecreaseVertSpace, "tbbDecreaseVertSpace")
        Me.tbbDecreaseVertSpace.Name = "tbbDecreaseVertSpace"
        Me.tbbDecreaseVertSpace.Tag = "DecreaseVertSpace"
        '
        'tbbRemoveVertSpace
        '
        resources.ApplyResources(Me.tbbRemoveVertSpace, "tbbRemoveVertSpace")
        Me.tbbRemoveVertSpace.Name = "tbbRemoveVertSpace"
        Me.tbbRemoveVertSpace.Tag = "RemoveVertSpace"
        '
        'tbbLine6
        '
        Me.tbbLine6.Name = "tbbLine6"
        Me.tbbLine6.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbCenterHoriz
        '
        resources.ApplyResources(Me.tbbCenterHoriz, "tbbCenterHoriz")
        Me.tbbCenterHoriz.Name = "tbbCenterHoriz"
        Me.tbbCenterHoriz.Tag = "CenterHoriz"
        '
        'tbbCenterVert
        '
        resources.ApplyResources(Me.tbbCenterVert, "tbbCenterVert")
        Me.tbbCenterVert.Name = "tbbCenterVert"
        Me.tbbCenterVert.Tag = "CenterVert"
        '
        'tbbLine7
        '
        Me.tbbLine7.Name = "tbbLine7"
        Me.tbbLine7.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbBringToFront
        '
        resources.ApplyResources(Me.tbbBringToFront, "tbbBringToFront")
        Me.tbbBringToFront.Name = "tbbBringToFront"
        Me.tbbBringToFront.Tag = "BringToFront"
        '
        'tbbSendToBack
        '
        resources.ApplyResources(Me.tbbSendToBack, "tbbSendToBack")
        Me.tbbSendToBack.Name = "tbbSendToBack"
        Me.tbbSendToBack.Tag = "SendToBack"
        '
        'imgLayout
        '
        Me.imgLayout.ImageStream = CType(resources.GetObject("imgLayout.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgLayout.TransparentColor = System.Drawing.Color.Transparent
        Me.imgLayout.Images.SetKeyName(0, "")
        Me.imgLayout.Images.SetKeyName(1, "")
        Me.imgLayout.Images.SetKeyName(2, "")
        Me.imgLayout.Images.SetKeyName(3, "")
        Me.imgLayout.Images.SetKeyName(4, "")
        Me.imgLayout.Images.SetKeyName(5, "")
        Me.imgLayout.Images.SetKeyName(6, "")
        Me.imgLayout.Images.SetKeyName(7, "")
        Me.imgLayout.Images.SetKeyName(8, "")
        Me.imgLayout.Images.SetKeyName(9, "")
        Me.imgLayout.Images.SetKeyName(10, "")
        Me.imgLayout.Images.SetKeyName(11, "")
        Me.imgLayout.Images.SetKeyName(12, "")
        Me.imgLayout.Images.SetKeyName(13, "")
        Me.imgLayout.Images.SetKeyName(14, "")
        Me.imgLayout.Images.SetKeyName(15, "")
        Me.imgLayout.Images.SetKeyName(16, "")
        Me.imgLayout.Images.SetKeyName(17, "")
        Me.imgLayout.Images.SetKeyName(18, "")
        Me.imgLayout.Images.SetKeyName(19, "")
        Me.imgLayout.Images.SetKeyName(20, "")
        Me.imgLayout.Images.SetKeyName(21, "")
        Me.imgLayout.Images.SetKeyName(22, "")
        '
        'panelTools
        '
        Me.panelTools.Controls.Add(Me.tlbARToolbox)
        Me.panelTools.Controls.Add(Me.lblActiveReports)
        resources.ApplyResources(Me.panelTools, "panelTools")
        Me.panelTools.Name = "panelTools"
        '
        'tlbARToolbox
        '
        resources.ApplyResources(Me.tlbARToolbox, "tlbARToolbox")
        Me.tlbARToolbox.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbbPointer, Me.tbbLabel, Me.tbbTextBox, Me.tbbCheckBox, Me.tbbPicture, Me.tbbShape, Me.tbbLine, Me.tbbRichTextBox, Me.tbbSubreport, Me.tbbPageBreak, Me.tbbBarcode, Me.tbbChart})
        Me.tlbARToolbox.ImageList = Me.imgToolbox
        Me.tlbARToolbox.Name = "tlbARToolbox"
        '
        'tbbPointer
        '
        resources.ApplyResources(Me.tbbPointer, "tbbPointer")
        Me.tbbPointer.Name = "tbbPointer"
        Me.tbbPointer.Tag = "Pointer"
        '
        'tbbLabel
        '
        resources.ApplyResources(Me.tbbLabel, "tbbLabel")
        Me.tbbLabel.Name = "tbbLabel"
        Me.tbbLabel.Tag = "Label"
        '
        'tbbTextBox
        '
        resources.ApplyResources(Me.tbbTextBox, "tbbTextBox")
        Me.tbbTextBox.Name = "tbbTextBox"
        Me.tbbTextBox.Tag = "TextBox"
        '
        'tbbCheckBox
        '
        resources.ApplyResources(Me.tbbCheckBox, "tbbCheckBox")
        Me.tbbCheckBox.Name = "tbbCheckBox"
        Me.tbbCheckBox.Tag = "CheckBox"
        '
        'tbbPicture
        '
        resources.ApplyResources(Me.tbbPicture, "tbbPicture")
        Me.tbbPicture.Name = "tbbPicture"
        Me.tbbPicture.Tag = "Picture"
        '
        'tbbShape
        '
        resources.ApplyResources(Me.tbbShape, "tbbShape")
        Me.tbbShape.Name = "tbbShape"
        Me.tbbShape.Tag = "Shape"
        '
        'tbbLine
        '
        resources.ApplyResources(Me.tbbLine, "tbbLine")
        Me.tbbLine.Name = "tbbLine"
        Me.tbbLine.Tag = "Line"
        '
        'tbbRichTextBox
        '
        resources.ApplyResources(Me.tbbRichTextBox, "tbbRichTextBox")
        Me.tbbRichTextBox.Name = "tbbRichTextBox"
        Me.tbbRichTextBox.Tag = "RichText"
        '
        'tbbSubreport
        '
        resources.ApplyResources(Me.tbbSubreport, "tbbSubreport")
        Me.tbbSubreport.Name = "tbbSubreport"
        Me.tbbSubreport.Tag = "Subreport"
        '
        'tbbPageBreak
        '
        resources.ApplyResources(Me.tbbPageBreak, "tbbPageBreak")
        Me.tbbPageBreak.Name = "tbbPageBreak"
        Me.tbbPageBreak.Tag = "PageBreak"
        '
        'tbbBarcode
        '
        resources.ApplyResources(Me.tbbBarcode, "tbbBarcode")
        Me.tbbBarcode.Name = "tbbBarcode"
        Me.tbbBarcode.Tag = "Barcode"
        '
        'tbbChart
        '
        resources.ApplyResources(Me.tbbChart, "tbbChart")
        Me.tbbChart.Name = "tbbChart"
        Me.tbbChart.Tag = "Chart"
        '
        'imgToolbox
        '
        Me.imgToolbox.ImageStream = CType(resources.GetObject("imgToolbox.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgToolbox.TransparentColor = System.Drawing.Color.Transparent
        Me.imgToolbox.Images.SetKeyName(0, "")
        Me.imgToolbox.Images.SetKeyName(1, "")
        Me.imgToolbox.Images.SetKeyName(2, "")
        Me.imgToolbox.Images.SetKeyName(3, "")
        Me.imgToolbox.Images.SetKeyName(4, "")
        Me.imgToolbox.Images.SetKeyName(5, "")
        Me.imgToolbox.Images.SetKeyName(6, "")
        Me.imgToolbox.Images.SetKeyName(7, "")
        Me.imgToolbox.Images.SetKeyName(8, "")
        Me.imgToolbox.Images.SetKeyName(9, "")
        Me.imgToolbox.Images.SetKeyName(10, "")
        Me.imgToolbox.Images.SetKeyName(11, "")
        '
        'lblActiveReports
        '
        Me.lblActiveReports.BackColor = System.Drawing.SystemColors.ControlDark
        resources.ApplyResources(Me.lblActiveReports, "lblActiveReports")
        Me.lblActiveReports.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblActiveReports.Name = "lblActiveReports"
        '
        'panelOptionsMain
        '
        resources.ApplyResources(Me.panelOptionsMain, "panelOptionsMain")
        Me.panelOptionsMain.BackColor = System.Drawing.Color.SandyBrown
        Me.panelOptionsMain.Controls.Add(Me.PanelOptionsMiddle)
        Me.panelOptionsMain.Controls.Add(Me.PanelOptionsBottom)
        Me.panelOptionsMain.Name = "panelOptionsMain"
        '
        'PanelOptionsMiddle
        '
        resources.ApplyResources(Me.PanelOptionsMiddle, "PanelOptionsMiddle")
        Me.PanelOptionsMiddle.BackColor = System.Drawing.SystemColors.Control
        Me.PanelOptionsMiddle.Controls.Add(Me.TabbedGroupsOptions)
        Me.PanelOptionsMiddle.Controls.Add(Me.PanelMOptionsSelectType)
        Me.PanelOptionsMiddle.Controls.Add(Me.PanelMOptionsHeader)
        Me.PanelOptionsMiddle.Controls.Add(Me.PanelMOptionsTextBox)
        Me.PanelOptionsMiddle.Controls.Add(Me.PanelMOptionsImageProperty)
        Me.PanelOptionsMiddle.Name = "PanelOptionsMiddle"
        '
        'TabbedGroupsOptions
        '
        Me.TabbedGroupsOptions.AllowDrop = True
        Me.TabbedGroupsOptions.AtLeastOneLeaf = True
        Me.TabbedGroupsOptions.DisplayTabMode = Crownwood.DotNetMagic.Controls.DisplayTabModes.HideAll
        resources.ApplyResources(Me.TabbedGroupsOptions, "TabbedGroupsOptions")
        Me.TabbedGroupsOptions.Name = "TabbedGroupsOptions"
        Me.TabbedGroupsOptions.ProminentLeaf = Nothing
        Me.TabbedGroupsOptions.ResizeBarColor = System.Drawing.SystemColors.Control
        Me.TabbedGroupsOptions.RootDirection = Crownwood.DotNetMagic.Common.LayoutDirection.Vertical
        '
        'PanelMOptionsSelectType
        '
        resources.ApplyResources(Me.PanelMOptionsSelectType, "PanelMOptionsSelectType")
        Me.PanelMOptionsSelectType.BackColor = System.Drawing.SystemColors.Control
        Me.PanelMOptionsSelectType.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelMOptionsSelectType.Controls.Add(Me.LinkLabelClearObject)
        Me.PanelMOptionsSelectType.Controls.Add(Me.LinkLabelInsertLastMessage)
        Me.PanelMOptionsSelectType.Controls.Add(Me.RadioButtonType5)
        Me.PanelMOptionsSelectType.Controls.Add(Me.RadioButtonType4)
        Me.PanelMOptionsSelectType.Controls.Add(Me.RadioButtonType3)
        Me.PanelMOptionsSelectType.Controls.Add(Me.RadioButtonType2)
        Me.PanelMOptionsSelectType.Name = "PanelMOptionsSelectType"
        '
        'LinkLabelClearObject
        '
        resources.ApplyResources(Me.LinkLabelClearObject, "LinkLabelClearObject")
        Me.LinkLabelClearObject.Name = "LinkLabelClearObject"
        Me.LinkLabelClearObject.TabStop = True
        Me.LinkLabelClearObject.Tag = "[Nothing}"
        Me.LinkLabelClearObject.VisitedLinkColor = System.Drawing.Color.Blue
        '
        'LinkLabelInsertLastMessage
        '
        resources.ApplyResources(Me.LinkLabelInsertLastMessage, "LinkLabelInsertLastMessage")
        Me.LinkLabelInsertLastMessage.Name = "LinkLabelInsertLastMessage"
        Me.LinkLabelInsertLastMessage.TabStop = True
        Me.LinkLabelInsertLastMessage.Tag = "[Nothing}"
        Me.LinkLabelInsertLastMessage.VisitedLinkColor = System.Drawing.Color.Blue
        '
        'RadioButtonType5
        '
        resources.ApplyResources(Me.RadioButtonType5, "RadioButtonType5")
        Me.RadioButtonType5.Name = "RadioButtonType5"
        '
        'RadioButtonType4
        '
        resources.ApplyResources(Me.RadioButtonType4, "RadioButtonType4")
        Me.RadioButtonType4.Name = "RadioButtonType4"
        '
        'RadioButtonType3
        '
        resources.ApplyResources(Me.RadioButtonType3, "RadioButtonType3")
        Me.RadioButtonType3.Name = "RadioButtonType3"
        '
        'RadioButtonType2
        '
        Me.RadioButtonType2.Checked = True
        resources.ApplyResources(Me.RadioButtonType2, "RadioButtonType2")
        Me.RadioButtonType2.Name = "RadioButtonType2"
        Me.RadioButtonType2.TabStop = True
        '
        'PanelMOptionsHeader
        '
        resources.ApplyResources(Me.PanelMOptionsHeader, "PanelMOptionsHeader")
        Me.PanelMOptionsHeader.BackColor = System.Drawing.SystemColors.Control
        Me.PanelMOptionsHeader.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelMOptionsHeader.Controls.Add(Me.CheckBoxFullLine)
        Me.PanelMOptionsHeader.Controls.Add(Me.LabelHeaderComboSelection)
        Me.PanelMOptionsHeader.Controls.Add(Me.ComboBoxHeaderComboSelection)
        Me.PanelMOptionsHeader.Controls.Add(Me.TextBoxEditHeaderValue)
        Me.PanelMOptionsHeader.Controls.Add(Me.LabelEditHeaderValue)
        Me.PanelMOptionsHeader.Controls.Add(Me.TextBoxEditHeaderCaption)
        Me.PanelMOptionsHeader.Controls.Add(Me.LabelEditHeaderCaption)
        Me.PanelMOptionsHeader.Controls.Add(Me.LinkLabelApply)
        Me.PanelMOptionsHeader.Name = "PanelMOptionsHeader"
        '
        'CheckBoxFullLine
        '
        resources.ApplyResources(Me.CheckBoxFullLine, "CheckBoxFullLine")
        Me.CheckBoxFullLine.Name = "CheckBoxFullLine"
        '
        'LabelHeaderComboSelection
        '
        resources.ApplyResources(Me.LabelHeaderComboSelection, "LabelHeaderComboSelection")
        Me.LabelHeaderComboSelection.Name = "LabelHeaderComboSelection"
        '
        'ComboBoxHeaderComboSelection
        '
        resources.ApplyResources(Me.ComboBoxHeaderComboSelection, "ComboBoxHeaderComboSelection")
        Me.ComboBoxHeaderComboSelection.Name = "ComboBoxHeaderComboSelection"
        '
        'TextBoxEditHeaderValue
        '
        resources.ApplyResources(Me.TextBoxEditHeaderValue, "TextBoxEditHeaderValue")
        Me.TextBoxEditHeaderValue.Name = "TextBoxEditHeaderValue"
        '
        'LabelEditHeaderValue
        '
        resources.ApplyResources(Me.LabelEditHeaderValue, "LabelEditHeaderValue")
        Me.LabelEditHeaderValue.Name = "LabelEditHeaderValue"
        '
        'TextBoxEditHeaderCaption
        '
        resources.ApplyResources(Me.TextBoxEditHeaderCaption, "TextBoxEditHeaderCaption")
        Me.TextBoxEditHeaderCaption.Name = "TextBoxEditHeaderCaption"
        '
        'LabelEditHeaderCaption
        '
        resources.ApplyResources(Me.LabelEditHeaderCaption, "LabelEditHeaderCaption")
        Me.LabelEditHeaderCaption.Name = "LabelEditHeaderCaption"
        '
        'LinkLabelApply
        '
        resources.ApplyResources(Me.LinkLabelApply, "LinkLabelApply")
        Me.LinkLabelApply.Name = "LinkLabelApply"
        Me.LinkLabelApply.TabStop = True
        '
        'PanelMOptionsTextBox
        '
        resources.ApplyResources(Me.PanelMOptionsTextBox, "PanelMOptionsTextBox")
        Me.PanelMOptionsTextBox.BackColor = System.Drawing.SystemColors.Control
        Me.PanelMOptionsTextBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelMOptionsTextBox.Controls.Add(Me.PanelRichTextboxControls)
        Me.PanelMOptionsTextBox.Controls.Add(Me.PanelCommentHeight)
        Me.PanelMOptionsTextBox.Controls.Add(Me.PanelEditTextBoxTop)
        Me.PanelMOptionsTextBox.Name = "PanelMOptionsTextBox"
        '
        'PanelRichTextboxControls
        '
        resources.ApplyResources(Me.PanelRichTextboxControls, "PanelRichTextboxControls")
        Me.PanelRichTextboxControls.BackColor = System.Drawing.SystemColors.Control
        Me.PanelRichTextboxControls.Controls.Add(Me.RichTextBoxShared)
        Me.PanelRichTextboxControls.Controls.Add(Me.ToolBarRichTextBox)
        Me.PanelRichTextboxControls.Name = "PanelRichTextboxControls"
        '
        'RichTextBoxShared
        '
        resources.ApplyResources(Me.RichTextBoxShared, "RichTextBoxShared")
        Me.RichTextBoxShared.Name = "RichTextBoxShared"
        '
        'ToolBarRichTextBox
        '
        resources.ApplyResources(Me.ToolBarRichTextBox, "ToolBarRichTextBox")
        Me.ToolBarRichTextBox.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.ToolBarButton1, Me.ToolBarButton2, Me.ToolBarButton3, Me.ToolBarButton4, Me.ToolBarButton5, Me.ToolBarButtonBold, Me.ToolBarButtonItalic, Me.ToolBarButtonUnderline, Me.ToolBarButton9, Me.ToolBarButton10, Me.ToolBarButton11, Me.ToolBarButton12, Me.ToolBarButton13, Me.ToolBarButton14, Me.ToolBarButton15, Me.ToolBarButton16, Me.ToolBarButton17})
        Me.ToolBarRichTextBox.Divider = False
        Me.ToolBarRichTextBox.ImageList = Me.imgReport
        Me.ToolBarRichTextBox.Name = "ToolBarRichTextBox"
        '
        'ToolBarButton1
        '
        Me.ToolBarButton1.Name = "ToolBarButton1"
        Me.ToolBarButton1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        resources.ApplyResources(Me.ToolBarButton1, "ToolBarButton1")
        '
        'ToolBarButton2
        '
        resources.ApplyResources(Me.ToolBarButton2, "ToolBarButton2")
        Me.ToolBarButton2.Name = "ToolBarButton2"
        Me.ToolBarButton2.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ToolBarButton2.Tag = "ViewGrid"
        '
        'ToolBarButton3
        '
        resources.ApplyResources(Me.ToolBarButton3, "ToolBarButton3")
        Me.ToolBarButton3.Name = "ToolBarButton3"
        Me.ToolBarButton3.Tag = "ReorderGroups"
        '
        'ToolBarButton4
        '
        resources.ApplyResources(Me.ToolBarButton4, "ToolBarButton4")
        Me.ToolBarButton4.Name = "ToolBarButton4"
        Me.ToolBarButton4.Tag = "EditScript"
        '
        'ToolBarButton5
        '
        Me.ToolBarButton5.Name = "ToolBarButton5"
        Me.ToolBarButton5.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        resources.ApplyResources(Me.ToolBarButton5, "ToolBarButton5")
        '
        'ToolBarButtonBold
        '
        resources.ApplyResources(Me.ToolBarButtonBold, "ToolBarButtonBold")
        Me.ToolBarButtonBold.Name = "ToolBarButtonBold"
        Me.ToolBarButtonBold.Tag = "Bold"
        '
        'ToolBarButtonItalic
        '
        resources.ApplyResources(Me.ToolBarButtonItalic, "ToolBarButtonItalic")
        Me.ToolBarButtonItalic.Name = "ToolBarButtonItalic"
        Me.ToolBarButtonItalic.Tag = "Italic"
        '
        'ToolBarButtonUnderline
        '
        resources.ApplyResources(Me.ToolBarButtonUnderline, "ToolBarButtonUnderline")
        Me.ToolBarButtonUnderline.Name = "ToolBarButtonUnderline"
        Me.ToolBarButtonUnderline.Tag = "Underline"
        '
        'ToolBarButton9
        '
        Me.ToolBarButton9.Name = "ToolBarButton9"
        Me.ToolBarButton9.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        resources.ApplyResources(Me.ToolBarButton9, "ToolBarButton9")
        '
        'ToolBarButton10
        '
        resources.ApplyResources(Me.ToolBarButton10, "ToolBarButton10")
        Me.ToolBarButton10.Name = "ToolBarButton10"
        Me.ToolBarButton10.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ToolBarButton10.Tag = "AlignLeft"
        '
        'ToolBarButton11
        '
        resources.ApplyResources(Me.ToolBarButton11, "ToolBarButton11")
        Me.ToolBarButton11.Name = "ToolBarButton11"
        Me.ToolBarButton11.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ToolBarButton11.Tag = "Center"
        '
        'ToolBarButton12
        '
        resources.ApplyResources(Me.ToolBarButton12, "ToolBarButton12")
        Me.ToolBarButton12.Name = "ToolBarButton12"
        Me.ToolBarButton12.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ToolBarButton12.Tag = "AlignRight"
        '
        'ToolBarButton13
        '
        resources.ApplyResources(Me.ToolBarButton13, "ToolBarButton13")
        Me.ToolBarButton13.Name = "ToolBarButton13"
        Me.ToolBarButton13.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ToolBarButton13.Tag = "Justify"
        '
        'ToolBarButton14
        '
        Me.ToolBarButton14.Name = "ToolBarButton14"
        Me.ToolBarButton14.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        resources.ApplyResources(Me.ToolBarButton14, "ToolBarButton14")
        '
        'ToolBarButton15
        '
        resources.ApplyResources(Me.ToolBarButton15, "ToolBarButton15")
        Me.ToolBarButton15.Name = "ToolBarButton15"
        Me.ToolBarButton15.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ToolBarButton15.Tag = "Bullets"
        '
        'ToolBarButton16
        '
        resources.ApplyResources(Me.ToolBarButton16, "ToolBarButton16")
        Me.ToolBarButton16.Name = "ToolBarButton16"
        Me.ToolBarButton16.Tag = "DecreaseIndent"
        '
        'ToolBarButton17
        '
        resources.ApplyResources(Me.ToolBarButton17, "ToolBarButton17")
        Me.ToolBarButton17.Name = "ToolBarButton17"
        Me.ToolBarButton17.Tag = "IncreaseIndent"
        '
        'PanelCommentHeight
        '
        Me.PanelCommentHeight.Controls.Add(Me.NumericUpDownTextAreaHeight)
        Me.PanelCommentHeight.Controls.Add(Me.Label1)
        resources.ApplyResources(Me.PanelCommentHeight, "PanelCommentHeight")
        Me.PanelCommentHeight.Name = "PanelCommentHeight"
        '
        'NumericUpDownTextAreaHeight
        '
        Me.NumericUpDownTextAreaHeight.DecimalPlaces = 2
        Me.NumericUpDownTextAreaHeight.Increment = New Decimal(New Integer() {2, 0, 0, 131072})
        resources.ApplyResources(Me.NumericUpDownTextAreaHeight, "NumericUpDownTextAreaHeight")
        Me.NumericUpDownTextAreaHeight.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.NumericUpDownTextAreaHeight.Name = "NumericUpDownTextAreaHeight"
        '
        'Label1
        '
        Me.Label1.AllowDrop = True
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'PanelEditTextBoxTop
        '
        Me.PanelEditTextBoxTop.Controls.Add(Me.LinkLableEditTextBoxInsertNote)
        resources.ApplyResources(Me.PanelEditTextBoxTop, "PanelEditTextBoxTop")
        Me.PanelEditTextBoxTop.Name = "PanelEditTextBoxTop"
        '
        'LinkLableEditTextBoxInsertNote
        '
        resources.ApplyResources(Me.LinkLableEditTextBoxInsertNote, "LinkLableEditTextBoxInsertNote")
        Me.LinkLableEditTextBoxInsertNote.Name = "LinkLableEditTextBoxInsertNote"
        Me.LinkLableEditTextBoxInsertNote.TabStop = True
        Me.LinkLableEditTextBoxInsertNote.VisitedLinkColor = System.Drawing.Color.Blue
        '
        'PanelMOptionsImageProperty
        '
        resources.ApplyResources(Me.PanelMOptionsImageProperty, "PanelMOptionsImageProperty")
        Me.PanelMOptionsImageProperty.BackColor = System.Drawing.SystemColors.Control
        Me.PanelMOptionsImageProperty.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelMOptionsImageProperty.Controls.Add(Me.GroupBox2)
        Me.PanelMOptionsImageProperty.Name = "PanelMOptionsImageProperty"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.RadioButtonEditPictureClip)
        Me.GroupBox2.Controls.Add(Me.RadioButtonEditPictureZoom)
        Me.GroupBox2.Controls.Add(Me.RadioButtonEditPictureStretch)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'RadioButtonEditPictureClip
        '
        resources.ApplyResources(Me.RadioButtonEditPictureClip, "RadioButtonEditPictureClip")
        Me.RadioButtonEditPictureClip.Name = "RadioButtonEditPictureClip"
        '
        'RadioButtonEditPictureZoom
        '
        resources.ApplyResources(Me.RadioButtonEditPictureZoom, "RadioButtonEditPictureZoom")
        Me.RadioButtonEditPictureZoom.Name = "RadioButtonEditPictureZoom"
        '
        'RadioButtonEditPictureStretch
        '
        resources.ApplyResources(Me.RadioButtonEditPictureStretch, "RadioButtonEditPictureStretch")
        Me.RadioButtonEditPictureStretch.Name = "RadioButtonEditPictureStretch"
        '
        'PanelOptionsBottom
        '
        Me.PanelOptionsBottom.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.PanelOptionsBottom, "PanelOptionsBottom")
        Me.PanelOptionsBottom.Name = "PanelOptionsBottom"
        '
        'PanelMOptionsPictureType
        '
        resources.ApplyResources(Me.PanelMOptionsPictureType, "PanelMOptionsPictureType")
        Me.PanelMOptionsPictureType.BackColor = System.Drawing.SystemColors.Control
        Me.PanelMOptionsPictureType.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelMOptionsPictureType.Controls.Add(Me.RadioButtonFromNameplate)
        Me.PanelMOptionsPictureType.Controls.Add(Me.LinkLabelInsertNameplate)
        Me.PanelMOptionsPictureType.Controls.Add(Me.LinkLabelResetObject)
        Me.PanelMOptionsPictureType.Controls.Add(Me.ComboBoxAvailable)
        Me.PanelMOptionsPictureType.Controls.Add(Me.Label6)
        Me.PanelMOptionsPictureType.Controls.Add(Me.ComboBoxDate)
        Me.PanelMOptionsPictureType.Controls.Add(Me.Label5)
        Me.PanelMOptionsPictureType.Controls.Add(Me.ComboBoxType)
        Me.PanelMOptionsPictureType.Controls.Add(Me.ComboBoxSection)
        Me.PanelMOptionsPictureType.Controls.Add(Me.ComboBoxTest)
        Me.PanelMOptionsPictureType.Controls.Add(Me.Label4)
        Me.PanelMOptionsPictureType.Controls.Add(Me.Label3)
        Me.PanelMOptionsPictureType.Controls.Add(Me.Label2)
        Me.PanelMOptionsPictureType.Controls.Add(Me.RadioButtonFromData)
        Me.PanelMOptionsPictureType.Controls.Add(Me.RadioButtonFromFile)
        Me.PanelMOptionsPictureType.Controls.Add(Me.LinkLabelOpenObject)
        Me.PanelMOptionsPictureType.Controls.Add(Me.LinkLabelInsertObject)
        Me.PanelMOptionsPictureType.Controls.Add(Me.LinkLabelEditChartInsertPicture)
        Me.PanelMOptionsPictureType.Name = "PanelMOptionsPictureType"
        '
        'RadioButtonFromNameplate
        '
        resources.ApplyResources(Me.RadioButtonFromNameplate, "RadioButtonFromNameplate")
        Me.RadioButtonFromNameplate.Name = "RadioButtonFromNameplate"
        '
        'LinkLabelInsertNameplate
        '
        resources.ApplyResources(Me.LinkLabelInsertNameplate, "LinkLabelInsertNameplate")
        Me.LinkLabelInsertNameplate.Name = "LinkLabelInsertNameplate"
        Me.LinkLabelInsertNameplate.TabStop = True
        Me.LinkLabelInsertNameplate.VisitedLinkColor = System.Drawing.Color.Blue
        '
        'LinkLabelResetObject
        '
        resources.ApplyResources(Me.LinkLabelResetObject, "LinkLabelResetObject")
        Me.LinkLabelResetObject.Name = "LinkLabelResetObject"
        Me.LinkLabelResetObject.TabStop = True
        Me.LinkLabelResetObject.VisitedLinkColor = System.Drawing.Color.Blue
        '
        'ComboBoxAvailable
        '
        Me.ComboBoxAvailable.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.ComboBoxAvailable, "ComboBoxAvailable")
        Me.ComboBoxAvailable.Name = "ComboBoxAvailable"
        Me.ComboBoxAvailable.Tag = "available"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'ComboBoxDate
        '
        Me.ComboBoxDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.ComboBoxDate, "ComboBoxDate")
        Me.ComboBoxDate.Name = "ComboBoxDate"
        Me.ComboBoxDate.Tag = "date"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'ComboBoxType
        '
        Me.ComboBoxType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.ComboBoxType, "ComboBoxType")
        Me.ComboBoxType.Name = "ComboBoxType"
        Me.ComboBoxType.Tag = "type"
        '
        'ComboBoxSection
        '
        Me.ComboBoxSection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.ComboBoxSection, "ComboBoxSection")
        Me.ComboBoxSection.Name = "ComboBoxSection"
        Me.ComboBoxSection.Tag = "section"
        '
        'ComboBoxTest
        '
        Me.ComboBoxTest.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.ComboBoxTest, "ComboBoxTest")
        Me.ComboBoxTest.Name = "ComboBoxTest"
        Me.ComboBoxTest.Tag = "test"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'RadioButtonFromData
        '
        resources.ApplyResources(Me.RadioButtonFromData, "RadioButtonFromData")
        Me.RadioButtonFromData.Name = "RadioButtonFromData"
        '
        'RadioButtonFromFile
        '
        resources.ApplyResources(Me.RadioButtonFromFile, "RadioButtonFromFile")
        Me.RadioButtonFromFile.Name = "RadioButtonFromFile"
        '
        'LinkLabelOpenObject
        '
        resources.ApplyResources(Me.LinkLabelOpenObject, "LinkLabelOpenObject")
        Me.LinkLabelOpenObject.Name = "LinkLabelOpenObject"
        Me.LinkLabelOpenObject.TabStop = True
        Me.LinkLabelOpenObject.VisitedLinkColor = System.Drawing.Color.Blue
        '
        'LinkLabelInsertObject
        '
        resources.ApplyResources(Me.LinkLabelInsertObject, "LinkLabelInsertObject")
        Me.LinkLabelInsertObject.Name = "LinkLabelInsertObject"
        Me.LinkLabelInsertObject.TabStop = True
        Me.LinkLabelInsertObject.VisitedLinkColor = System.Drawing.Color.Blue
        '
        'LinkLabelEditChartInsertPicture
        '
        resources.ApplyResources(Me.LinkLabelEditChartInsertPicture, "LinkLabelEditChartInsertPicture")
        Me.LinkLabelEditChartInsertPicture.Name = "LinkLabelEditChartInsertPicture"
        Me.LinkLabelEditChartInsertPicture.TabStop = True
        Me.LinkLabelEditChartInsertPicture.VisitedLinkColor = System.Drawing.Color.Blue
        '
        'TabControlDesignerPages
        '
        resources.ApplyResources(Me.TabControlDesignerPages, "TabControlDesignerPages")
        Me.TabControlDesignerPages.Name = "TabControlDesignerPages"
        Me.TabControlDesignerPages.OfficeDockSides = False
        Me.TabControlDesignerPages.SelectedIndex = 0
        Me.TabControlDesignerPages.ShowDropSelect = False
        Me.TabControlDesignerPages.TabPages.AddRange(New Crownwood.DotNetMagic.Controls.TabPage() {Me.TabPage1})
        Me.TabControlDesignerPages.TextTips = True
        '
        'TabPage1
        '
        Me.TabPage1.InactiveBackColor = System.Drawing.Color.Empty
        Me.TabPage1.InactiveTextBackColor = System.Drawing.Color.Empty
        Me.TabPage1.InactiveTextColor = System.Drawing.Color.Empty
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.SelectBackColor = System.Drawing.Color.Empty
        Me.TabPage1.SelectTextBackColor = System.Drawing.Color.Empty
        Me.TabPage1.SelectTextColor = System.Drawing.Color.Empty
        '
        'TabControlOptionsRight
        '
        Me.TabControlOptionsRight.AllowDragReorder = False
        Me.TabControlOptionsRight.BoldSelectedPage = True
        Me.TabControlOptionsRight.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.TabControlOptionsRight, "TabControlOptionsRight")
        Me.TabControlOptionsRight.Name = "TabControlOptionsRight"
        Me.TabControlOptionsRight.OfficeDockSides = False
        Me.TabControlOptionsRight.SelectedIndex = 0
        Me.TabControlOptionsRight.ShowDropSelect = False
        Me.TabControlOptionsRight.TabPages.AddRange(New Crownwood.DotNetMagic.Controls.TabPage() {Me.Options, Me.Design})
        Me.TabControlOptionsRight.TextTips = True
        '
        'Options
        '
        Me.Options.Control = Me.panelOptionsMain
        Me.Options.InactiveBackColor = System.Drawing.Color.Empty
        Me.Options.InactiveTextBackColor = System.Drawing.Color.Empty
        Me.Options.InactiveTextColor = System.Drawing.Color.Empty
        resources.ApplyResources(Me.Options, "Options")
        Me.Options.Name = "Options"
        Me.Options.SelectBackColor = System.Drawing.Color.Empty
        Me.Options.SelectTextBackColor = System.Drawing.Color.Empty
        Me.Options.SelectTextColor = System.Drawing.Color.Empty
        '
        'Design
        '
        Me.Design.Control = Me.PanelPropertiesMain
        Me.Design.InactiveBackColor = System.Drawing.Color.Empty
        Me.Design.InactiveTextBackColor = System.Drawing.Color.Empty
        Me.Design.InactiveTextColor = System.Drawing.Color.Empty
        resources.ApplyResources(Me.Design, "Design")
        Me.Design.Name = "Design"
        Me.Design.SelectBackColor = System.Drawing.Color.Empty
        Me.Design.Selected = False
        Me.Design.SelectTextBackColor = System.Drawing.Color.Empty
        Me.Design.SelectTextColor = System.Drawing.Color.Empty
        '
        'PanelPropertiesMain
        '
        Me.PanelPropertiesMain.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.PanelPropertiesMain.Controls.Add(Me.sptProperties)
        Me.PanelPropertiesMain.Controls.Add(Me.panelReportContents)
        Me.PanelPropertiesMain.Controls.Add(Me.panelProperties)
        resources.ApplyResources(Me.PanelPropertiesMain, "PanelPropertiesMain")
        Me.PanelPropertiesMain.Name = "PanelPropertiesMain"
        '
        'sptProperties
        '
        resources.ApplyResources(Me.sptProperties, "sptProperties")
        Me.sptProperties.Name = "sptProperties"
        Me.sptProperties.TabStop = False
        '
        'panelReportContents
        '
        Me.panelReportContents.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.panelReportContents.Controls.Add(Me.pgMain)
        resources.ApplyResources(Me.panelReportContents, "panelReportContents")
        Me.panelReportContents.Name = "panelReportContents"
        '
        'pgMain
        '
        Me.pgMain.CommandsBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        resources.ApplyResources(Me.pgMain, "pgMain")
        Me.pgMain.LineColor = System.Drawing.SystemColors.ScrollBar
        Me.pgMain.Name = "pgMain"
        '
        'panelProperties
        '
        Me.panelProperties.Controls.Add(Me.ardReportExplorer)
        resources.ApplyResources(Me.panelProperties, "panelProperties")
        Me.panelProperties.Name = "panelProperties"
        '
        'ardReportExplorer
        '
        resources.ApplyResources(Me.ardReportExplorer, "ardReportExplorer")
        Me.ardReportExplorer.Name = "ardReportExplorer"
        Me.ardReportExplorer.ReportDesigner = Nothing
        '
        'sptDesigner
        '
        Me.sptDesigner.BackColor = System.Drawing.SystemColors.ControlDark
        Me.sptDesigner.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.sptDesigner, "sptDesigner")
        Me.sptDesigner.Name = "sptDesigner"
        Me.sptDesigner.TabStop = False
        '
        'mnuMain
        '
        Me.mnuMain.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuPrintPreview, Me.mnuSep1, Me.mnuLoadLayout, Me.mnuSaveLayout, Me.mnuSep2, Me.mnuPageSetup, Me.mnuSep3, Me.mnuExit})
        resources.ApplyResources(Me.mnuFile, "mnuFile")
        '
        'mnuPrintPreview
        '
        Me.mnuPrintPreview.Index = 0
        resources.ApplyResources(Me.mnuPrintPreview, "mnuPrintPreview")
        '
        'mnuSep1
        '
        Me.mnuSep1.Index = 1
        resources.ApplyResources(Me.mnuSep1, "mnuSep1")
        '
        'mnuLoadLayout
        '
        Me.mnuLoadLayout.Index = 2
        resources.ApplyResources(Me.mnuLoadLayout, "mnuLoadLayout")
        '
        'mnuSaveLayout
        '
        Me.mnuSaveLayout.Index = 3
        resources.ApplyResources(Me.mnuSaveLayout, "mnuSaveLayout")
        '
        'mnuSep2
        '
        Me.mnuSep2.Index = 4
        resources.ApplyResources(Me.mnuSep2, "mnuSep2")
        '
        'mnuPageSetup
        '
        Me.mnuPageSetup.Index = 5
        resources.ApplyResources(Me.mnuPageSetup, "mnuPageSetup")
        '
        'mnuSep3
        '
        Me.mnuSep3.Index = 6
        resources.ApplyResources(Me.mnuSep3, "mnuSep3")
        '
        'mnuExit
        '
        Me.mnuExit.Index = 7
        resources.ApplyResources(Me.mnuExit, "mnuExit")
        '
        'TabControlOptionsLeft
        '
        resources.ApplyResources(Me.TabControlOptionsLeft, "TabControlOptionsLeft")
        Me.TabControlOptionsLeft.Name = "TabControlOptionsLeft"
        Me.TabControlOptionsLeft.OfficeDockSides = False
        Me.TabControlOptionsLeft.SelectedIndex = 0
        Me.TabControlOptionsLeft.ShowDropSelect = False
        Me.TabControlOptionsLeft.TabPages.AddRange(New Crownwood.DotNetMagic.Controls.TabPage() {Me.TabPageDesignTools})
        Me.TabControlOptionsLeft.TextTips = True
        '
        'TabPageDesignTools
        '
        Me.TabPageDesignTools.Control = Me.panelTools
        Me.TabPageDesignTools.InactiveBackColor = System.Drawing.Color.Empty
        Me.TabPageDesignTools.InactiveTextBackColor = System.Drawing.Color.Empty
        Me.TabPageDesignTools.InactiveTextColor = System.Drawing.Color.Empty
        resources.ApplyResources(Me.TabPageDesignTools, "TabPageDesignTools")
        Me.TabPageDesignTools.Name = "TabPageDesignTools"
        Me.TabPageDesignTools.SelectBackColor = System.Drawing.Color.Empty
        Me.TabPageDesignTools.SelectTextBackColor = System.Drawing.Color.Empty
        Me.TabPageDesignTools.SelectTextColor = System.Drawing.Color.Empty
        '
        'PanelTopUserControls
        '
        Me.PanelTopUserControls.Controls.Add(Me.PanelTopCurrentSelection)
        Me.PanelTopUserControls.Controls.Add(Me.PanelTopRptdetails)
        Me.PanelTopUserControls.Controls.Add(Me.Panel1)
        resources.ApplyResources(Me.PanelTopUserControls, "PanelTopUserControls")
        Me.PanelTopUserControls.Name = "PanelTopUserControls"
        '
        'PanelTopCurrentSelection
        '
        Me.PanelTopCurrentSelection.BackColor = System.Drawing.Color.White
        Me.PanelTopCurrentSelection.Controls.Add(Me.rtfCurrentSelection)
        resources.ApplyResources(Me.PanelTopCurrentSelection, "PanelTopCurrentSelection")
        Me.PanelTopCurrentSelection.Name = "PanelTopCurrentSelection"
        '
        'rtfCurrentSelection
        '
        Me.rtfCurrentSelection.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.rtfCurrentSelection, "rtfCurrentSelection")
        Me.rtfCurrentSelection.Name = "rtfCurrentSelection"
        '
        'PanelTopRptdetails
        '
        Me.PanelTopRptdetails.BackColor = System.Drawing.Color.White
        Me.PanelTopRptdetails.Controls.Add(Me.rtfRepDetails)
        resources.ApplyResources(Me.PanelTopRptdetails, "PanelTopRptdetails")
        Me.PanelTopRptdetails.Name = "PanelTopRptdetails"
        '
        'rtfRepDetails
        '
        Me.rtfRepDetails.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.rtfRepDetails, "rtfRepDetails")
        Me.rtfRepDetails.Name = "rtfRepDetails"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.PanelToolbarPages)
        Me.Panel1.Controls.Add(Me.Splitter1)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'PanelToolbarPages
        '
        Me.PanelToolbarPages.Controls.Add(Me.ButtonInsert11)
        Me.PanelToolbarPages.Controls.Add(Me.ButtonInsert22)
        Me.PanelToolbarPages.Controls.Add(Me.ButtonInsert12)
        Me.PanelToolbarPages.Controls.Add(Me.ButtonInsert10)
        Me.PanelToolbarPages.Controls.Add(Me.ButtonRemovePage)
        Me.PanelToolbarPages.Controls.Add(Me._isDefaultCB)
        Me.PanelToolbarPages.Controls.Add(Me.LabelInsertPage)
        Me.PanelToolbarPages.Controls.Add(Me.ButtonInsert21)
        resources.ApplyResources(Me.PanelToolbarPages, "PanelToolbarPages")
        Me.PanelToolbarPages.Name = "PanelToolbarPages"
        '
        'ButtonInsert11
        '
        Me.ButtonInsert11.Image = CType(resources.GetObject("ButtonInsert11.Image"), System.Drawing.Image)
        resources.ApplyResources(Me.ButtonInsert11, "ButtonInsert11")
        Me.ButtonInsert11.Name = "ButtonInsert11"
        Me.ButtonInsert11.Style = Crownwood.DotNetMagic.Common.VisualStyle.IDE2005
        Me.ButtonInsert11.Tag = "T11"
        '
        'ButtonInsert22
        '
        Me.ButtonInsert22.Image = CType(resources.GetObject("ButtonInsert22.Image"), System.Drawing.Image)
        resources.ApplyResources(Me.ButtonInsert22, "ButtonInsert22")
        Me.ButtonInsert22.Name = "ButtonInsert22"
        Me.ButtonInsert22.Style = Crownwood.DotNetMagic.Common.VisualStyle.IDE2005
        Me.ButtonInsert22.Tag = "T22"
        '
        'ButtonInsert12
        '
        Me.ButtonInsert12.IDE2005GradBack = True
        Me.ButtonInsert12.Image = CType(resources.GetObject("ButtonInsert12.Image"), System.Drawing.Image)
        resources.ApplyResources(Me.ButtonInsert12, "ButtonInsert12")
        Me.ButtonInsert12.Name = "ButtonInsert12"
        Me.ButtonInsert12.Style = Crownwood.DotNetMagic.Common.VisualStyle.IDE2005
        Me.ButtonInsert12.Tag = "T12"
        '
        'ButtonInsert10
        '
        Me.ButtonInsert10.Image = CType(resources.GetObject("ButtonInsert10.Image"), System.Drawing.Image)
        resources.ApplyResources(Me.ButtonInsert10, "ButtonInsert10")
        Me.ButtonInsert10.Name = "ButtonInsert10"
        Me.ButtonInsert10.Style = Crownwood.DotNetMagic.Common.VisualStyle.IDE2005
        Me.ButtonInsert10.Tag = "T10"
        '
        'ButtonRemovePage
        '
        Me.ButtonRemovePage.Image = CType(resources.GetObject("ButtonRemovePage.Image"), System.Drawing.Image)
        resources.ApplyResources(Me.ButtonRemovePage, "ButtonRemovePage")
        Me.ButtonRemovePage.Name = "ButtonRemovePage"
        Me.ButtonRemovePage.Style = Crownwood.DotNetMagic.Common.VisualStyle.IDE2005
        '
        '_isDefaultCB
        '
        resources.ApplyResources(Me._isDefaultCB, "_isDefaultCB")
        Me._isDefaultCB.Name = "_isDefaultCB"
        '
        'LabelInsertPage
        '
        resources.ApplyResources(Me.LabelInsertPage, "LabelInsertPage")
        Me.LabelInsertPage.Name = "LabelInsertPage"
        '
        'ButtonInsert21
        '
        Me.ButtonInsert21.Image = CType(resources.GetObject("ButtonInsert21.Image"), System.Drawing.Image)
        resources.ApplyResources(Me.ButtonInsert21, "ButtonInsert21")
        Me.ButtonInsert21.Name = "ButtonInsert21"
        Me.ButtonInsert21.Style = Crownwood.DotNetMagic.Common.VisualStyle.IDE2005
        Me.ButtonInsert21.Tag = "T21"
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.Black
        Me.Splitter1.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.Splitter1, "Splitter1")
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.TabStop = False
        '
        'ImageListTemplates
        '
        Me.ImageListTemplates.ImageStream = CType(resources.GetObject("ImageListTemplates.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListTemplates.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListTemplates.Images.SetKeyName(0, "")
        Me.ImageListTemplates.Images.SetKeyName(1, "")
        Me.ImageListTemplates.Images.SetKeyName(2, "")
        Me.ImageListTemplates.Images.SetKeyName(3, "")
        Me.ImageListTemplates.Images.SetKeyName(4, "")
        Me.ImageListTemplates.Images.SetKeyName(5, "")
        '
        'ToolBarButton6
        '
        Me.ToolBarButton6.Name = "ToolBarButton6"
        resources.ApplyResources(Me.ToolBarButton6, "ToolBarButton6")
        '
        'DesignerForm
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.TabControlDesignerPages)
        Me.Controls.Add(Me.sptDesigner)
        Me.Controls.Add(Me.PanelMOptionsPictureType)
        Me.Controls.Add(Me.TabControlOptionsRight)
        Me.Controls.Add(Me.TabControlOptionsLeft)
        Me.Controls.Add(Me.panelDesigner)
        Me.Controls.Add(Me.PanelTopUserControls)
        Me.Name = "DesignerForm"
        Me.panelDesigner.ResumeLayout(False)
        Me.panelDesigner.PerformLayout()
        Me.panelTools.ResumeLayout(False)
        Me.panelTools.PerformLayout()
        Me.panelOptionsMain.ResumeLayout(False)
        Me.PanelOptionsMiddle.ResumeLayout(False)
        CType(Me.TabbedGroupsOptions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelMOptionsSelectType.ResumeLayout(False)
        Me.PanelMOptionsSelectType.PerformLayout()
        Me.PanelMOptionsHeader.ResumeLayout(False)
        Me.PanelMOptionsHeader.PerformLayout()
        Me.PanelMOptionsTextBox.ResumeLayout(False)
        Me.PanelRichTextboxControls.ResumeLayout(False)
        Me.PanelCommentHeight.ResumeLayout(False)
        CType(Me.NumericUpDownTextAreaHeight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelEditTextBoxTop.ResumeLayout(False)
        Me.PanelEditTextBoxTop.PerformLayout()
        Me.PanelMOptionsImageProperty.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.PanelMOptionsPictureType.ResumeLayout(False)
        Me.PanelMOptionsPictureType.PerformLayout()
        Me.TabControlDesignerPages.ResumeLayout(False)
        Me.TabControlOptionsRight.ResumeLayout(False)
        Me.PanelPropertiesMain.ResumeLayout(False)
        Me.panelReportContents.ResumeLayout(False)
        Me.panelProperties.ResumeLayout(False)
        Me.TabControlOptionsLeft.ResumeLayout(False)
        Me.PanelTopUserControls.ResumeLayout(False)
        Me.PanelTopCurrentSelection.ResumeLayout(False)
        Me.PanelTopRptdetails.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.PanelToolbarPages.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
