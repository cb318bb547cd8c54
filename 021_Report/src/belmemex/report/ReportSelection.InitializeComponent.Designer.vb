Namespace belmemex.report
Partial Public Class ReportSelection
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ReportSelection))
        Dim DefaultNameTemplateSelectionTextCellType As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim DefaultDescriptionTemplateSelectionTextCellType As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim DefaultAssetTypeTemplateSelectionTextCellType As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim DefaultCreatedByTemplateSelectionTextCellType As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim DefaultNameTemplateSelectionTextCellType1 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim DefaultDescriptionTemplateSelectionTextCellType1 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim DefaultAssetTypeTemplateSelectionTextCellType1 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim DefaultCreatedByTemplateSelectionTextCellType1 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Me._fromdatel = New System.Windows.Forms.Label()
        Me.descTA = New System.Windows.Forms.TextBox()
        Me._submitl = New System.Windows.Forms.Label()
        Me._allmotorsRB = New System.Windows.Forms.RadioButton()
        Me._todatel = New System.Windows.Forms.Label()
        Me.ButtonClose = New System.Windows.Forms.Button()
        Me.ButtonPreview = New System.Windows.Forms.Button()
        Me._noteCB = New System.Windows.Forms.CheckBox()
        Me.diagnoteCB = New System.Windows.Forms.CheckBox()
        Me.nameCB = New System.Windows.Forms.ComboBox()
        Me._selnameNameRB = New System.Windows.Forms.RadioButton()
        Me._selnameCircuitRB = New System.Windows.Forms.RadioButton()
        Me._selnameUserIDRB = New System.Windows.Forms.RadioButton()
        Me._nameselGB = New System.Windows.Forms.GroupBox()
        Me._dateselGB = New System.Windows.Forms.GroupBox()
        Me.toDTP = New System.Windows.Forms.DateTimePicker()
        Me.fromDTP = New System.Windows.Forms.DateTimePicker()
        Me.seldatesRB = New System.Windows.Forms.RadioButton()
        Me._alldatesRB = New System.Windows.Forms.RadioButton()
        Me.descBox = New System.Windows.Forms.TextBox()
        Me.reportLB = New System.Windows.Forms.ListBox()
        Me._submitBox = New System.Windows.Forms.TextBox()
        Me._descl = New System.Windows.Forms.Label()
        Me._motorselGB = New System.Windows.Forms.GroupBox()
        Me._selmotorsRB = New System.Windows.Forms.RadioButton()
        Me._label = New System.Windows.Forms.Label()
        Me.cbShowColor = New System.Windows.Forms.CheckBox()
        Me.ButtonPrintOnly = New System.Windows.Forms.Button()
        Me.PanelDefaultReports = New System.Windows.Forms.Panel()
        Me.PanelDesignerDetailedReports = New System.Windows.Forms.Panel()
        Me.PanelTemplates = New System.Windows.Forms.Panel()
        Me.GroupBoxSelectBlank = New System.Windows.Forms.GroupBox()
        Me.ButtonDesign = New System.Windows.Forms.Button()
        Me.ButtonTemplate10 = New Crownwood.DotNetMagic.Controls.ButtonWithStyle()
        Me.ButtonTemplate11 = New Crownwood.DotNetMagic.Controls.ButtonWithStyle()
        Me.ButtonTemplate22 = New Crownwood.DotNetMagic.Controls.ButtonWithStyle()
        Me.ButtonTemplate21 = New Crownwood.DotNetMagic.Controls.ButtonWithStyle()
        Me.ButtonTemplate12 = New Crownwood.DotNetMagic.Controls.ButtonWithStyle()
        Me.GroupBoxReportType = New System.Windows.Forms.GroupBox()
        Me.RadioButtonTypeSingle = New System.Windows.Forms.RadioButton()
        Me.RadioButtonTypeBatch = New System.Windows.Forms.RadioButton()
        Me.PanelTemplateSpread = New System.Windows.Forms.Panel()
        Me.fpsTemplateSelection = New FarPoint.Win.Spread.FpSpread()
        Me.fpsTemplateSelection_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.PanelTopFPS = New System.Windows.Forms.Panel()
        Me.fps2TemplateSelection = New FarPoint.Win.Spread.FpSpread()
        Me.fps2TemplateSelection_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.CheckBoxRefreshData = New System.Windows.Forms.CheckBox()
        Me.RadioButtonTypeMultiple = New System.Windows.Forms.RadioButton()
        Me.LabelAssetType = New System.Windows.Forms.Label()
        Me.CheckBoxShowSelectedAssetType = New System.Windows.Forms.CheckBox()
        Me.ComboBoxAssetType = New System.Windows.Forms.ComboBox()
        Me.CheckBoxShowSelectedAsset = New System.Windows.Forms.CheckBox()
        Me.RadioButtonTemplatesList = New System.Windows.Forms.RadioButton()
        Me.RadioButtonBatchList = New System.Windows.Forms.RadioButton()
        Me.RadioButtonReportsList = New System.Windows.Forms.RadioButton()
        Me.RadioButtonDefault = New System.Windows.Forms.RadioButton()
        Me.RadioButtonCreateNew = New System.Windows.Forms.RadioButton()
        Me.fpsTemplateSelectionContextMenu = New System.Windows.Forms.ContextMenu()
        Me.ConMnuSetAsDefault = New System.Windows.Forms.MenuItem()
        Me.ConMnuEdit = New System.Windows.Forms.MenuItem()
        Me.ConMnuDelete = New System.Windows.Forms.MenuItem()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.PanelRightMain = New System.Windows.Forms.Panel()
        Me.PanelMainButtons = New System.Windows.Forms.Panel()
        Me.ButtonEdit = New System.Windows.Forms.Button()
        Me.ButtonRefresh = New System.Windows.Forms.Button()
        Me.PanelLeftMain = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.topSC = New System.Windows.Forms.SplitContainer()
        Me.controlSC = New System.Windows.Forms.SplitContainer()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.ProgressBar = New System.Windows.Forms.ProgressBar()
        Me._nameselGB.SuspendLayout()
        Me._dateselGB.SuspendLayout()
        Me._motorselGB.SuspendLayout()
        Me.PanelDefaultReports.SuspendLayout()
        Me.PanelDesignerDetailedReports.SuspendLayout()
        Me.PanelTemplates.SuspendLayout()
        Me.GroupBoxSelectBlank.SuspendLayout()
        Me.GroupBoxReportType.SuspendLayout()
        Me.PanelTemplateSpread.SuspendLayout()
        CType(Me.fpsTemplateSelection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpsTemplateSelection_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelTopFPS.SuspendLayout()
        CType(Me.fps2TemplateSelection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fps2TemplateSelection_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.PanelRightMain.SuspendLayout()
        Me.PanelMainButtons.SuspendLayout()
        Me.PanelLeftMain.SuspendLayout()
        CType(Me.topSC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.topSC.Panel1.SuspendLayout()
        Me.topSC.Panel2.SuspendLayout()
        Me.topSC.SuspendLayout()
        CType(Me.controlSC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.controlSC.Panel1.SuspendLayout()
        Me.controlSC.Panel2.SuspendLayout()
        Me.controlSC.SuspendLayout()
        Me.SuspendLayout()
        '
        '_fromdatel
        '
        resources.ApplyResources(Me._fromdatel, "_fromdatel")
        Me._fromdatel.Name = "_fromdatel"
        '
        'descTA
        '
        resources.ApplyResources(Me.descTA, "descTA")
        Me.descTA.Name = "descTA"
        '
        '_submitl
        '
        resources.ApplyResources(Me._submitl, "_submitl")
        Me._submitl.Name = "_submitl"
        '
        '_allmotorsRB
        '
        resources.ApplyResources(Me._allmotorsRB, "_allmotorsRB")
        Me._allmotorsRB.Name = "_allmotorsRB"
        '
        '_todatel
        '
        resources.ApplyResources(Me._todatel, "_todatel")
        Me._todatel.Name = "_todatel"
        '
        'ButtonClose
        '
        resources.ApplyResources(Me.ButtonClose, "ButtonClose")
        Me.ButtonClose.Name = "ButtonClose"
        Me.ButtonClose.Tag = "Close"
        '
        'ButtonPreview
        '
        resources.ApplyResources(Me.ButtonPreview, "ButtonPreview")
        Me.ButtonPreview.Name = "ButtonPreview"
        Me.ButtonPreview.Tag = "Preview"
        '
        '_noteCB
        '
        resources.ApplyResources(Me._noteCB, "_noteCB")
        Me._noteCB.Name = "_noteCB"
        '
        'diagnoteCB
        '
        resources.ApplyResources(Me.diagnoteCB, "diagnoteCB")
        Me.diagnoteCB.Name = "diagnoteCB"
        '
        'nameCB
        '
        Me.nameCB.DisplayMember = "Text"
        resources.ApplyResources(Me.nameCB, "nameCB")
        Me.nameCB.Name = "nameCB"
        '
        '_selnameNameRB
        '
        Me._selnameNameRB.Checked = True
        resources.ApplyResources(Me._selnameNameRB, "_selnameNameRB")
        Me._selnameNameRB.Name = "_selnameNameRB"
        Me._selnameNameRB.TabStop = True
        '
        '_selnameCircuitRB
        '
        resources.ApplyResources(Me._selnameCircuitRB, "_selnameCircuitRB")
        Me._selnameCircuitRB.Name = "_selnameCircuitRB"
        '
        '_selnameUserIDRB
        '
        resources.ApplyResources(Me._selnameUserIDRB, "_selnameUserIDRB")
        Me._selnameUserIDRB.Name = "_selnameUserIDRB"
        '
        '_nameselGB
        '
        Me._nameselGB.Controls.Add(Me.nameCB)
        resources.ApplyResources(Me._nameselGB, "_nameselGB")
        Me._nameselGB.Name = "_nameselGB"
        Me._nameselGB.TabStop = False
        '
        '_dateselGB
        '
        Me._dateselGB.Controls.Add(Me.toDTP)
        Me._dateselGB.Controls.Add(Me.fromDTP)
        Me._dateselGB.Controls.Add(Me._todatel)
        Me._dateselGB.Controls.Add(Me._fromdatel)
        Me._dateselGB.Controls.Add(Me.seldatesRB)
        Me._dateselGB.Controls.Add(Me._alldatesRB)
        resources.ApplyResources(Me._dateselGB, "_dateselGB")
        Me._dateselGB.Name = "_dateselGB"
        Me._dateselGB.TabStop = False
        '
        'toDTP
        '
        Me.toDTP.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        resources.ApplyResources(Me.toDTP, "toDTP")
        Me.toDTP.Name = "toDTP"
        '
        'fromDTP
        '
        Me.fromDTP.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        resources.ApplyResources(Me.fromDTP, "fromDTP")
        Me.fromDTP.Name = "fromDTP"
        '
        'seldatesRB
        '
        resources.ApplyResources(Me.seldatesRB, "seldatesRB")
        Me.seldatesRB.Name = "seldatesRB"
        '
        '_alldatesRB
        '
        Me._alldatesRB.Checked = True
        resources.ApplyResources(Me._alldatesRB, "_alldatesRB")
        Me._alldatesRB.Name = "_alldatesRB"
        Me._alldatesRB.TabStop = True
        '
        'descBox
        '
        resources.ApplyResources(Me.descBox, "descBox")
        Me.descBox.Name = "descBox"
        '
        'reportLB
        '
        resources.ApplyResources(Me.reportLB, "reportLB")
        Me.reportLB.Name = "reportLB"
        '
        '_submitBox
        '
        resources.ApplyResources(Me._submitBox, "_submitBox")
        Me._submitBox.Name = "_submitBox"
        '
        '_descl
        '
        resources.ApplyResources(Me._descl, "_descl")
        Me._descl.Name = "_descl"
        '
        '_motorselGB
        '
        Me._motorselGB.Controls.Add(Me._selmotorsRB)
        Me._motorselGB.Controls.Add(Me._allmotorsRB)
        Me._motorselGB.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        resources.ApplyResources(Me._motorselGB, "_motorselGB")
        Me._motorselGB.Name = "_motorselGB"
        Me._motorselGB.TabStop = False
        '
        '_selmotorsRB
        '
        resources.ApplyResources(Me._selmotorsRB, "_selmotorsRB")
        Me._selmotorsRB.Name = "_selmotorsRB"
        '
        '_label
        '
        resources.ApplyResources(Me._label, "_label")
        Me._label.Name = "_label"
        '
        'cbShowColor
        '
        resources.ApplyResources(Me.cbShowColor, "cbShowColor")
        Me.cbShowColor.Checked = True
        Me.cbShowColor.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbShowColor.Name = "cbShowColor"
        '
        'ButtonPrintOnly
        '
        resources.ApplyResources(Me.ButtonPrintOnly, "ButtonPrintOnly")
        Me.ButtonPrintOnly.Name = "ButtonPrintOnly"
        Me.ButtonPrintOnly.Tag = "Print"
        '
        'PanelDefaultReports
        '
        resources.ApplyResources(Me.PanelDefaultReports, "PanelDefaultReports")
        Me.PanelDefaultReports.Controls.Add(Me._motorselGB)
        Me.PanelDefaultReports.Controls.Add(Me.descBox)
        Me.PanelDefaultReports.Controls.Add(Me._submitBox)
        Me.PanelDefaultReports.Controls.Add(Me._descl)
        Me.PanelDefaultReports.Controls.Add(Me._nameselGB)
        Me.PanelDefaultReports.Controls.Add(Me._dateselGB)
        Me.PanelDefaultReports.Controls.Add(Me._noteCB)
        Me.PanelDefaultReports.Controls.Add(Me.diagnoteCB)
        Me.PanelDefaultReports.Controls.Add(Me.cbShowColor)
        Me.PanelDefaultReports.Controls.Add(Me._submitl)
        Me.PanelDefaultReports.Cursor = System.Windows.Forms.Cursors.Default
        Me.PanelDefaultReports.Name = "PanelDefaultReports"
        '
        'PanelDesignerDetailedReports
        '
        Me.PanelDesignerDetailedReports.Controls.Add(Me.PanelTemplates)
        Me.PanelDesignerDetailedReports.Controls.Add(Me.PanelTemplateSpread)
        Me.PanelDesignerDetailedReports.Controls.Add(Me.Panel2)
        Me.PanelDesignerDetailedReports.Controls.Add(Me.Panel1)
        resources.ApplyResources(Me.PanelDesignerDetailedReports, "PanelDesignerDetailedReports")
        Me.PanelDesignerDetailedReports.Name = "PanelDesignerDetailedReports"
        '
        'PanelTemplates
        '
        Me.PanelTemplates.Controls.Add(Me.GroupBoxSelectBlank)
        Me.PanelTemplates.Controls.Add(Me.GroupBoxReportType)
        resources.ApplyResources(Me.PanelTemplates, "PanelTemplates")
        Me.PanelTemplates.Name = "PanelTemplates"
        '
        'GroupBoxSelectBlank
        '
        Me.GroupBoxSelectBlank.Controls.Add(Me.ButtonDesign)
        Me.GroupBoxSelectBlank.Controls.Add(Me.ButtonTemplate10)
        Me.GroupBoxSelectBlank.Controls.Add(Me.ButtonTemplate11)
        Me.GroupBoxSelectBlank.Controls.Add(Me.ButtonTemplate22)
        Me.GroupBoxSelectBlank.Controls.Add(Me.ButtonTemplate21)
        Me.GroupBoxSelectBlank.Controls.Add(Me.ButtonTemplate12)
        Me.GroupBoxSelectBlank.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        resources.ApplyResources(Me.GroupBoxSelectBlank, "GroupBoxSelectBlank")
        Me.GroupBoxSelectBlank.Name = "GroupBoxSelectBlank"
        Me.GroupBoxSelectBlank.TabStop = False
        '
        'ButtonDesign
        '
        resources.ApplyResources(Me.ButtonDesign, "ButtonDesign")
        Me.ButtonDesign.Name = "ButtonDesign"
        Me.ButtonDesign.UseVisualStyleBackColor = True
        '
        'ButtonTemplate10
        '
        Me.ButtonTemplate10.ButtonStyle = Crownwood.DotNetMagic.Common.ButtonStyle.Style3DXP
        Me.ButtonTemplate10.Image = CType(resources.GetObject("ButtonTemplate10.Image"), System.Drawing.Image)
        resources.ApplyResources(Me.ButtonTemplate10, "ButtonTemplate10")
        Me.ButtonTemplate10.Name = "ButtonTemplate10"
        Me.ButtonTemplate10.Style = Crownwood.DotNetMagic.Common.VisualStyle.IDE2005
        Me.ButtonTemplate10.Tag = "T10"
        '
        'ButtonTemplate11
        '
        Me.ButtonTemplate11.ButtonStyle = Crownwood.DotNetMagic.Common.ButtonStyle.Style3DXP
        Me.ButtonTemplate11.Image = CType(resources.GetObject("ButtonTemplate11.Image"), System.Drawing.Image)
        resources.ApplyResources(Me.ButtonTemplate11, "ButtonTemplate11")
        Me.ButtonTemplate11.Name = "ButtonTemplate11"
        Me.ButtonTemplate11.Style = Crownwood.DotNetMagic.Common.VisualStyle.IDE2005
        Me.ButtonTemplate11.Tag = "T11"
        '
        'ButtonTemplate22
        '
        Me.ButtonTemplate22.ButtonStyle = Crownwood.DotNetMagic.Common.ButtonStyle.Style3DXP
        Me.ButtonTemplate22.Image = CType(resources.GetObject("ButtonTemplate22.Image"), System.Drawing.Image)
        resources.ApplyResources(Me.ButtonTemplate22, "ButtonTemplate22")
        Me.ButtonTemplate22.Name = "ButtonTemplate22"
        Me.ButtonTemplate22.Style = Crownwood.DotNetMagic.Common.VisualStyle.IDE2005
        Me.ButtonTemplate22.Tag = "T22"
        '
        'ButtonTemplate21
        '
        Me.ButtonTemplate21.ButtonStyle = Crownwood.DotNetMagic.Common.ButtonStyle.Style3DXP
        Me.ButtonTemplate21.Image = CType(resources.GetObject("ButtonTemplate21.Image"), System.Drawing.Image)
        resources.ApplyResources(Me.ButtonTemplate21, "ButtonTemplate21")
        Me.ButtonTemplate21.Name = "ButtonTemplate21"
        Me.ButtonTemplate21.Style = Crownwood.DotNetMagic.Common.VisualStyle.IDE2005
        Me.ButtonTemplate21.Tag = "T21"
        '
        'ButtonTemplate12
        '
        Me.ButtonTemplate12.ButtonStyle = Crownwood.DotNetMagic.Common.ButtonStyle.Style3DXP
        Me.ButtonTemplate12.Image = CType(resources.GetObject("ButtonTemplate12.Image"), System.Drawing.Image)
        resources.ApplyResources(Me.ButtonTemplate12, "ButtonTemplate12")
        Me.ButtonTemplate12.Name = "ButtonTemplate12"
        Me.ButtonTemplate12.Pushed = True
        Me.ButtonTemplate12.Style = Crownwood.DotNetMagic.Common.VisualStyle.IDE2005
        Me.ButtonTemplate12.Tag = "T12"
        '
        'GroupBoxReportType
        '
        Me.GroupBoxReportType.Controls.Add(Me.RadioButtonTypeSingle)
        Me.GroupBoxReportType.Controls.Add(Me.RadioButtonTypeBatch)
        resources.ApplyResources(Me.GroupBoxReportType, "GroupBoxReportType")
        Me.GroupBoxReportType.Name = "GroupBoxReportType"
        Me.GroupBoxReportType.TabStop = False
        '
        'RadioButtonTypeSingle
        '
        resources.ApplyResources(Me.RadioButtonTypeSingle, "RadioButtonTypeSingle")
        Me.RadioButtonTypeSingle.Checked = True
        Me.RadioButtonTypeSingle.Name = "RadioButtonTypeSingle"
        Me.RadioButtonTypeSingle.TabStop = True
        Me.RadioButtonTypeSingle.Tag = "Single"
        '
        'RadioButtonTypeBatch
        '
        resources.ApplyResources(Me.RadioButtonTypeBatch, "RadioButtonTypeBatch")
        Me.RadioButtonTypeBatch.Name = "RadioButtonTypeBatch"
        Me.RadioButtonTypeBatch.Tag = "Batch"
        '
        'PanelTemplateSpread
        '
        Me.PanelTemplateSpread.Controls.Add(Me.fpsTemplateSelection)
        Me.PanelTemplateSpread.Controls.Add(Me.Panel3)
        Me.PanelTemplateSpread.Controls.Add(Me.PanelTopFPS)
        resources.ApplyResources(Me.PanelTemplateSpread, "PanelTemplateSpread")
        Me.PanelTemplateSpread.Name = "PanelTemplateSpread"
        '
        'fpsTemplateSelection
        '
        resources.ApplyResources(Me.fpsTemplateSelection, "fpsTemplateSelection")
        Me.fpsTemplateSelection.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.fpsTemplateSelection.ButtonDrawMode = FarPoint.Win.Spread.ButtonDrawModes.AlwaysPrimaryButton
        Me.fpsTemplateSelection.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        Me.fpsTemplateSelection.Name = "fpsTemplateSelection"
        Me.fpsTemplateSelection.SelectionBlockOptions = FarPoint.Win.Spread.SelectionBlockOptions.Rows
        Me.fpsTemplateSelection.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.fpsTemplateSelection_Sheet1})
        Me.fpsTemplateSelection.TextTipPolicy = FarPoint.Win.Spread.TextTipPolicy.Fixed
        Me.fpsTemplateSelection.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        '
        'fpsTemplateSelection_Sheet1
        '
        Me.fpsTemplateSelection_Sheet1.Reset()
        Me.fpsTemplateSelection_Sheet1.SheetName = "Sheet1"
        '  Formulas and custom names must be loaded with R1C1 reference style
        Me.fpsTemplateSelection_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.fpsTemplateSelection_Sheet1.ColumnCount = 5
        Me.fpsTemplateSelection_Sheet1.RowCount = 0
        Me.fpsTemplateSelection_Sheet1.ActiveColumnIndex = -1
        Me.fpsTemplateSelection_Sheet1.ActiveRowIndex = -1
        Me.fpsTemplateSelection_Sheet1.ColumnHeader.Cells.Get(0, 0).Value = "Default"
        Me.fpsTemplateSelection_Sheet1.ColumnHeader.Cells.Get(0, 1).Value = "Name"
        Me.fpsTemplateSelection_Sheet1.ColumnHeader.Cells.Get(0, 2).Value = "Description"
        Me.fpsTemplateSelection_Sheet1.ColumnHeader.Cells.Get(0, 3).Value = "Asset Type"
        Me.fpsTemplateSelection_Sheet1.ColumnHeader.Cells.Get(0, 4).Value = "Created By"
        Me.fpsTemplateSelection_Sheet1.ColumnHeader.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fpsTemplateSelection_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.fpsTemplateSelection_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.fpsTemplateSelection_Sheet1.ColumnHeader.Rows.Get(0).Height = 16.0!
        Me.fpsTemplateSelection_Sheet1.Columns.Get(0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.fpsTemplateSelection_Sheet1.Columns.Get(0).Label = "Default"
        Me.fpsTemplateSelection_Sheet1.Columns.Get(0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.fpsTemplateSelection_Sheet1.Columns.Get(0).Width = 49.0!
        Me.fpsTemplateSelection_Sheet1.Columns.Get(1).CellType = DefaultNameTemplateSelectionTextCellType
        Me.fpsTemplateSelection_Sheet1.Columns.Get(1).Label = "Name"
        Me.fpsTemplateSelection_Sheet1.Columns.Get(1).Width = 194.0!
        Me.fpsTemplateSelection_Sheet1.Columns.Get(2).CellType = DefaultDescriptionTemplateSelectionTextCellType
        Me.fpsTemplateSelection_Sheet1.Columns.Get(2).Label = "Description"
        Me.fpsTemplateSelection_Sheet1.Columns.Get(2).Width = 194.0!
        Me.fpsTemplateSelection_Sheet1.Columns.Get(3).CellType = DefaultAssetTypeTemplateSelectionTextCellType
        Me.fpsTemplateSelection_Sheet1.Columns.Get(3).Label = "Asset Type"
        Me.fpsTemplateSelection_Sheet1.Columns.Get(3).Width = 179.0!
        Me.fpsTemplateSelection_Sheet1.Columns.Get(4).CellType = DefaultCreatedByTemplateSelectionTextCellType
        Me.fpsTemplateSelection_Sheet1.Columns.Get(4).Label = "Created By"
        Me.fpsTemplateSelection_Sheet1.Columns.Get(4).Width = 194.0!
        Me.fpsTemplateSelection_Sheet1.DataAutoCellTypes = False
        Me.fpsTemplateSelection_Sheet1.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fpsTemplateSelection_Sheet1.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.fpsTemplateSelection_Sheet1.DefaultStyle.Parent = "DataAreaDefault"
        Me.fpsTemplateSelection_Sheet1.OperationMode = FarPoint.Win.Spread.OperationMode.SingleSelect
        Me.fpsTemplateSelection_Sheet1.RowHeader.Columns.Default.Resizable = False
        Me.fpsTemplateSelection_Sheet1.RowHeader.Columns.Get(0).Width = 9.0!
        Me.fpsTemplateSelection_Sheet1.RowHeader.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fpsTemplateSelection_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.fpsTemplateSelection_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.fpsTemplateSelection_Sheet1.RowHeader.Visible = False
        Me.fpsTemplateSelection_Sheet1.Rows.Default.Height = 14.0!
        Me.fpsTemplateSelection_Sheet1.SelectionPolicy = FarPoint.Win.Spread.Model.SelectionPolicy.[Single]
        Me.fpsTemplateSelection_Sheet1.SelectionUnit = FarPoint.Win.Spread.Model.SelectionUnit.Row
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.Panel3, "Panel3")
        Me.Panel3.Name = "Panel3"
        '
        'PanelTopFPS
        '
        Me.PanelTopFPS.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelTopFPS.Controls.Add(Me.fps2TemplateSelection)
        resources.ApplyResources(Me.PanelTopFPS, "PanelTopFPS")
        Me.PanelTopFPS.Name = "PanelTopFPS"
        '
        'fps2TemplateSelection
        '
        resources.ApplyResources(Me.fps2TemplateSelection, "fps2TemplateSelection")
        Me.fps2TemplateSelection.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.fps2TemplateSelection.ButtonDrawMode = FarPoint.Win.Spread.ButtonDrawModes.AlwaysPrimaryButton
        Me.fps2TemplateSelection.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        Me.fps2TemplateSelection.Name = "fps2TemplateSelection"
        Me.fps2TemplateSelection.SelectionBlockOptions = FarPoint.Win.Spread.SelectionBlockOptions.Rows
        Me.fps2TemplateSelection.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.fps2TemplateSelection_Sheet1})
        Me.fps2TemplateSelection.TextTipPolicy = FarPoint.Win.Spread.TextTipPolicy.Fixed
        Me.fps2TemplateSelection.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        '
        'fps2TemplateSelection_Sheet1
        '
        Me.fps2TemplateSelection_Sheet1.Reset()
        Me.fps2TemplateSelection_Sheet1.SheetName = "Sheet1"
        '  Formulas and custom names must be loaded with R1C1 reference style
        Me.fps2TemplateSelection_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.fps2TemplateSelection_Sheet1.ColumnCount = 5
        Me.fps2TemplateSelection_Sheet1.RowCount = 0
        Me.fps2TemplateSelection_Sheet1.ActiveColumnIndex = -1
        Me.fps2TemplateSelection_Sheet1.ActiveRowIndex = -1
        Me.fps2TemplateSelection_Sheet1.ColumnHeader.Cells.Get(0, 0).Value = "Default"
        Me.fps2TemplateSelection_Sheet1.ColumnHeader.Cells.Get(0, 1).Value = "Name"
        Me.fps2TemplateSelection_Sheet1.ColumnHeader.Cells.Get(0, 2).Value = "Description"
        Me.fps2TemplateSelection_Sheet1.ColumnHeader.Cells.Get(0, 3).Value = "Asset Type"
        Me.fps2TemplateSelection_Sheet1.ColumnHeader.Cells.Get(0, 4).Value = "Created By"
        Me.fps2TemplateSelection_Sheet1.ColumnHeader.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.fps2TemplateSelection_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.fps2TemplateSelection_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.fps2TemplateSelection_Sheet1.ColumnHeader.Rows.Get(0).Height = 16.0!
        Me.fps2TemplateSelection_Sheet1.Columns.Get(0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.fps2TemplateSelection_Sheet1.Columns.Get(0).Label = "Default"
        Me.fps2TemplateSelection_Sheet1.Columns.Get(0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.fps2TemplateSelection_Sheet1.Columns.Get(0).Width = 49.0!
        Me.fps2TemplateSelection_Sheet1.Columns.Get(1).CellType = DefaultNameTemplateSelectionTextCellType1
        Me.fps2TemplateSelection_Sheet1.Columns.Get(1).Label = "Name"
        Me.fps2TemplateSelection_Sheet1.Columns.Get(1).Width = 194.0!
        Me.fps2TemplateSelection_Sheet1.Columns.Get(2).CellType = DefaultDescriptionTemplateSelectionTextCellType1
        Me.fps2TemplateSelection_Sheet1.Columns.Get(2).Label = "Description"
        Me.fps2TemplateSelection_Sheet1.Columns.Get(2).Width = 194.0!
        Me.fps2TemplateSelection_Sheet1.Columns.Get(3).CellType = DefaultAssetTypeTemplateSelectionTextCellType1
        Me.fps2TemplateSelection_Sheet1.Columns.Get(3).Label = "Asset Type"
        Me.fps2TemplateSelection_Sheet1.Columns.Get(3).Width = 179.0!
        Me.fps2TemplateSelection_Sheet1.Columns.Get(4).CellType = DefaultCreatedByTemplateSelectionTextCellType1
        Me.fps2TemplateSelection_Sheet1.Columns.Get(4).Label = "Created By"
        Me.fps2TemplateSelection_Sheet1.Columns.Get(4).Width = 194.0!
        Me.fps2TemplateSelection_Sheet1.DataAutoCellTypes = False
        Me.fps2TemplateSelection_Sheet1.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.fps2TemplateSelection_Sheet1.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.fps2TemplateSelection_Sheet1.DefaultStyle.Parent = "DataAreaDefault"
        Me.fps2TemplateSelection_Sheet1.OperationMode = FarPoint.Win.Spread.OperationMode.SingleSelect
        Me.fps2TemplateSelection_Sheet1.RowHeader.Columns.Default.Resizable = False
        Me.fps2TemplateSelection_Sheet1.RowHeader.Columns.Get(0).Width = 9.0!
        Me.fps2TemplateSelection_Sheet1.RowHeader.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.fps2TemplateSelection_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.fps2TemplateSelection_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.fps2TemplateSelection_Sheet1.RowHeader.Visible = False
        Me.fps2TemplateSelection_Sheet1.Rows.Default.Height = 14.0!
        Me.fps2TemplateSelection_Sheet1.SelectionPolicy = FarPoint.Win.Spread.Model.SelectionPolicy.[Single]
        Me.fps2TemplateSelection_Sheet1.SelectionUnit = FarPoint.Win.Spread.Model.SelectionUnit.Row
        '
        'Panel2
        '
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Name = "Panel2"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.CheckBoxRefreshData)
        Me.Panel1.Controls.Add(Me.RadioButtonTypeMultiple)
        Me.Panel1.Controls.Add(Me.LabelAssetType)
        Me.Panel1.Controls.Add(Me.CheckBoxShowSelectedAssetType)
        Me.Panel1.Controls.Add(Me.ComboBoxAssetType)
        Me.Panel1.Controls.Add(Me.CheckBoxShowSelectedAsset)
        Me.Panel1.Controls.Add(Me.RadioButtonTemplatesList)
        Me.Panel1.Controls.Add(Me.RadioButtonBatchList)
        Me.Panel1.Controls.Add(Me.RadioButtonReportsList)
        Me.Panel1.Controls.Add(Me.RadioButtonDefault)
        Me.Panel1.Controls.Add(Me.RadioButtonCreateNew)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'CheckBoxRefreshData
        '
        resources.ApplyResources(Me.CheckBoxRefreshData, "CheckBoxRefreshData")
        Me.CheckBoxRefreshData.Name = "CheckBoxRefreshData"
        '
        'RadioButtonTypeMultiple
        '
        resources.ApplyResources(Me.RadioButtonTypeMultiple, "RadioButtonTypeMultiple")
        Me.RadioButtonTypeMultiple.Name = "RadioButtonTypeMultiple"
        Me.RadioButtonTypeMultiple.Tag = "Multiple"
        '
        'LabelAssetType
        '
        Me.LabelAssetType.AutoEllipsis = True
        resources.ApplyResources(Me.LabelAssetType, "LabelAssetType")
        Me.LabelAssetType.Name = "LabelAssetType"
        '
        'CheckBoxShowSelectedAssetType
        '
        resources.ApplyResources(Me.CheckBoxShowSelectedAssetType, "CheckBoxShowSelectedAssetType")
        Me.CheckBoxShowSelectedAssetType.Checked = True
        Me.CheckBoxShowSelectedAssetType.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxShowSelectedAssetType.Name = "CheckBoxShowSelectedAssetType"
        '
        'ComboBoxAssetType
        '
        resources.ApplyResources(Me.ComboBoxAssetType, "ComboBoxAssetType")
        Me.ComboBoxAssetType.Name = "ComboBoxAssetType"
        '
        'CheckBoxShowSelectedAsset
        '
        resources.ApplyResources(Me.CheckBoxShowSelectedAsset, "CheckBoxShowSelectedAsset")
        Me.CheckBoxShowSelectedAsset.Name = "CheckBoxShowSelectedAsset"
        '
        'RadioButtonTemplatesList
        '
        Me.RadioButtonTemplatesList.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.RadioButtonTemplatesList, "RadioButtonTemplatesList")
        Me.RadioButtonTemplatesList.Name = "RadioButtonTemplatesList"
        Me.RadioButtonTemplatesList.UseVisualStyleBackColor = False
        '
        'RadioButtonBatchList
        '
        Me.RadioButtonBatchList.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.RadioButtonBatchList, "RadioButtonBatchList")
        Me.RadioButtonBatchList.Name = "RadioButtonBatchList"
        Me.RadioButtonBatchList.UseVisualStyleBackColor = False
        '
        'RadioButtonReportsList
        '
        Me.RadioButtonReportsList.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.RadioButtonReportsList, "RadioButtonReportsList")
        Me.RadioButtonReportsList.Name = "RadioButtonReportsList"
        Me.RadioButtonReportsList.UseVisualStyleBackColor = False
        '
        'RadioButtonDefault
        '
        Me.RadioButtonDefault.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.RadioButtonDefault, "RadioButtonDefault")
        Me.RadioButtonDefault.Name = "RadioButtonDefault"
        Me.RadioButtonDefault.UseVisualStyleBackColor = False
        '
        'RadioButtonCreateNew
        '
        Me.RadioButtonCreateNew.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.RadioButtonCreateNew, "RadioButtonCreateNew")
        Me.RadioButtonCreateNew.Name = "RadioButtonCreateNew"
        Me.RadioButtonCreateNew.UseVisualStyleBackColor = False
        '
        'fpsTemplateSelectionContextMenu
        '
        Me.fpsTemplateSelectionContextMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ConMnuSetAsDefault, Me.ConMnuEdit, Me.ConMnuDelete})
        '
        'ConMnuSetAsDefault
        '
        Me.ConMnuSetAsDefault.Index = 0
        resources.ApplyResources(Me.ConMnuSetAsDefault, "ConMnuSetAsDefault")
        '
        'ConMnuEdit
        '
        Me.ConMnuEdit.Index = 1
        resources.ApplyResources(Me.ConMnuEdit, "ConMnuEdit")
        '
        'ConMnuDelete
        '
        Me.ConMnuDelete.Index = 2
        resources.ApplyResources(Me.ConMnuDelete, "ConMnuDelete")
        '
        'ButtonCancel
        '
        resources.ApplyResources(Me.ButtonCancel, "ButtonCancel")
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Tag = "Cancel"
        '
        'PanelRightMain
        '
        Me.PanelRightMain.Controls.Add(Me.PanelDesignerDetailedReports)
        Me.PanelRightMain.Controls.Add(Me.PanelMainButtons)
        Me.PanelRightMain.Controls.Add(Me.PanelDefaultReports)
        resources.ApplyResources(Me.PanelRightMain, "PanelRightMain")
        Me.PanelRightMain.Name = "PanelRightMain"
        '
        'PanelMainButtons
        '
        resources.ApplyResources(Me.PanelMainButtons, "PanelMainButtons")
        Me.PanelMainButtons.Controls.Add(Me.ButtonEdit)
        Me.PanelMainButtons.Controls.Add(Me.ButtonRefresh)
        Me.PanelMainButtons.Controls.Add(Me.ButtonClose)
        Me.PanelMainButtons.Controls.Add(Me.ButtonPreview)
        Me.PanelMainButtons.Controls.Add(Me.ButtonPrintOnly)
        Me.PanelMainButtons.Controls.Add(Me.ButtonCancel)
        Me.PanelMainButtons.Name = "PanelMainButtons"
        '
        'ButtonEdit
        '
        resources.ApplyResources(Me.ButtonEdit, "ButtonEdit")
        Me.ButtonEdit.Name = "ButtonEdit"
        Me.ButtonEdit.Tag = "Edit"
        '
        'ButtonRefresh
        '
        resources.ApplyResources(Me.ButtonRefresh, "ButtonRefresh")
        Me.ButtonRefresh.Name = "ButtonRefresh"
        Me.ButtonRefresh.Tag = "Refresh"
        '
        'PanelLeftMain
        '
        Me.PanelLeftMain.Controls.Add(Me.Label1)
        Me.PanelLeftMain.Controls.Add(Me.descTA)
        Me.PanelLeftMain.Controls.Add(Me._label)
        Me.PanelLeftMain.Controls.Add(Me.reportLB)
        resources.ApplyResources(Me.PanelLeftMain, "PanelLeftMain")
        Me.PanelLeftMain.Name = "PanelLeftMain"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'topSC
        '
        resources.ApplyResources(Me.topSC, "topSC")
        Me.topSC.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.topSC.Name = "topSC"
        '
        'topSC.Panel1
        '
        Me.topSC.Panel1.Controls.Add(Me.PanelLeftMain)
        '
        'topSC.Panel2
        '
        Me.topSC.Panel2.Controls.Add(Me.PanelRightMain)
        '
        'controlSC
        '
        resources.ApplyResources(Me.controlSC, "controlSC")
        Me.controlSC.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.controlSC.Name = "controlSC"
        '
        'controlSC.Panel1
        '
        Me.controlSC.Panel1.Controls.Add(Me.topSC)
        '
        'controlSC.Panel2
        '
        Me.controlSC.Panel2.Controls.Add(Me.lblStatus)
        Me.controlSC.Panel2.Controls.Add(Me.ProgressBar)
        '
        'lblStatus
        '
        Me.lblStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblStatus, "lblStatus")
        Me.lblStatus.Name = "lblStatus"
        '
        'ProgressBar
        '
        resources.ApplyResources(Me.ProgressBar, "ProgressBar")
        Me.ProgressBar.Maximum = 0
        Me.ProgressBar.Name = "ProgressBar"
        '
        'ReportSelection
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.controlSC)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "ReportSelection"
        Me._nameselGB.ResumeLayout(False)
        Me._dateselGB.ResumeLayout(False)
        Me._motorselGB.ResumeLayout(False)
        Me.PanelDefaultReports.ResumeLayout(False)
        Me.PanelDefaultReports.PerformLayout()
        Me.PanelDesignerDetailedReports.ResumeLayout(False)
        Me.PanelTemplates.ResumeLayout(False)
        Me.GroupBoxSelectBlank.ResumeLayout(False)
        Me.GroupBoxReportType.ResumeLayout(False)
        Me.GroupBoxReportType.PerformLayout()
        Me.PanelTemplateSpread.ResumeLayout(False)
        CType(Me.fpsTemplateSelection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpsTemplateSelection_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelTopFPS.ResumeLayout(False)
        CType(Me.fps2TemplateSelection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fps2TemplateSelection_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.PanelRightMain.ResumeLayout(False)
        Me.PanelMainButtons.ResumeLayout(False)
        Me.PanelLeftMain.ResumeLayout(False)
        Me.PanelLeftMain.PerformLayout()
        Me.topSC.Panel1.ResumeLayout(False)
        Me.topSC.Panel2.ResumeLayout(False)
        CType(Me.topSC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.topSC.ResumeLayout(False)
        Me.controlSC.Panel1.ResumeLayout(False)
        Me.controlSC.Panel2.ResumeLayout(False)
        CType(Me.controlSC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.controlSC.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
