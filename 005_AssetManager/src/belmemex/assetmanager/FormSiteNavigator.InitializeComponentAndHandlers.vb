' Builds the site navigator window: a top bar with a read-only location box and View/Edit menus,
' then a navigation area with a sites tree, a segment tree and a row-selecting grid that has
' status labels and select/drag buttons. InitializeComponent suspends layout on each container,
' applies resource values and resumes layout at the end. SETUP_AddHandlers and SETUP_ToolTips wire
' grid and button events and tooltips separately from that layout code.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports belmemex.util
Imports belmemex.util.selection
Imports System.ComponentModel
Imports System.Resources
Imports belmemex.assetmanager_Core



Namespace belmemex.assetmanager
Partial Public Class FormSiteNavigator
    Inherits Global.belmemex.util.BelmemexForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(FormSiteNavigator))
        PanelTop = New Windows.Forms.Panel()
        PanelTypes = New Windows.Forms.Panel()
        PanelTopToolBar = New Windows.Forms.Panel()
        TextLocationBar = New Windows.Forms.TextBox()
        Label1 = New Windows.Forms.Label()
        PanelButtons = New Windows.Forms.Panel()
        siteNavMenuStrip = New Windows.Forms.MenuStrip()
        ViewToolStripMenuItem = New Windows.Forms.ToolStripMenuItem()
        SitesToolStripMenuItem = New Windows.Forms.ToolStripMenuItem()
        FoldersToolStripMenuItem = New Windows.Forms.ToolStripMenuItem()
        AssetsToolStripMenuItem = New Windows.Forms.ToolStripMenuItem()
        EditToolStripMenuItem = New Windows.Forms.ToolStripMenuItem()
        SelectAllToolStripMenuItem = New Windows.Forms.ToolStripMenuItem()
        PanelNavigation = New Windows.Forms.Panel()
        PanelFpsControls = New Windows.Forms.Panel()
        pnlEAMCapture = New Windows.Forms.Panel()
        lblEAMStatus = New Windows.Forms.Label()
        progressBarEAMCapture = New Windows.Forms.ProgressBar()
        pnlSelectionInfo = New Windows.Forms.Panel()
        LastMceTestControl1 = New LastMceTestControl()
        LastEmaxTestControl1 = New LastEmaxTestControl()
        pnlTestSetup = New Windows.Forms.Panel()
        pnlNameplate = New Windows.Forms.Panel()
        fpsSegmentsAndAssets = New FarPoint.Win.Spread.FpSpread()
        fpsSegmentsAndAssets_Sheet1 = New FarPoint.Win.Spread.SheetView()
        PanelfpsButtons = New Windows.Forms.Panel()
        PanelStatus = New Windows.Forms.Panel()
        azureBusPanel = New Windows.Forms.Panel()
        LabelFolderCount = New Windows.Forms.Label()
        LabelAssetCount = New Windows.Forms.Label()
        LabelSelectedCount = New Windows.Forms.Label()
        PanelSelectAndDragButtons = New Windows.Forms.Panel()
        ButtonDragSelectedItems = New Windows.Forms.Button()
        ButtonSelectAll = New Windows.Forms.Button()
        Splitter2 = New Windows.Forms.Splitter()
        PanelTree = New Windows.Forms.Panel()
        TreeViewSegment = New Windows.Forms.TreeView()
        ContextMenu1 = New Windows.Forms.ContextMenu()
        MenuItem1 = New Windows.Forms.MenuItem()
        MenuItem2 = New Windows.Forms.MenuItem()
        MenuItem3 = New Windows.Forms.MenuItem()
        Splitter1 = New Windows.Forms.Splitter()
        PanelSites = New Windows.Forms.Panel()
        TreeViewRS = New Windows.Forms.TreeView()
        contextMenuSite = New Windows.Forms.ContextMenu()
        menuItemAddFolder = New Windows.Forms.MenuItem()
        menuItemAddSegment = New Windows.Forms.MenuItem()
        ImageListTree = New Windows.Forms.ImageList(components)
        ToolTip1 = New ToolTip(components)
        ContextMenu2 = New Windows.Forms.ContextMenu()
        azureToolTip = New ToolTip(components)
        PanelTop.SuspendLayout()
        PanelTypes.SuspendLayout()
        PanelTopToolBar.SuspendLayout()
        PanelButtons.SuspendLayout()
        siteNavMenuStrip.SuspendLayout()
        PanelNavigation.SuspendLayout()
        PanelFpsControls.SuspendLayout()
        pnlEAMCapture.SuspendLayout()
        pnlSelectionInfo.SuspendLayout()
        CType(Me.fpsSegmentsAndAssets, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpsSegmentsAndAssets_Sheet1, ComponentModel.ISupportInitialize).BeginInit()
        PanelfpsButtons.SuspendLayout()
        PanelStatus.SuspendLayout()
        PanelSelectAndDragButtons.SuspendLayout()
        PanelTree.SuspendLayout()
        PanelSites.SuspendLayout()
        SuspendLayout()
        ' 
        ' PanelTop
        ' 
        PanelTop.Controls.Add(PanelTypes)
        PanelTop.Controls.Add(PanelButtons)
        resources.ApplyResources(PanelTop, "PanelTop")
        PanelTop.Name = "PanelTop"
        ' 
        ' PanelTypes
        ' 
        PanelTypes.BorderStyle = Windows.Forms.BorderStyle.FixedSingle
        PanelTypes.Controls.Add(PanelTopToolBar)
        resources.ApplyResources(PanelTypes, "PanelTypes")
        PanelTypes.Name = "PanelTypes"
        ' 
        ' PanelTopToolBar
        ' 
        PanelTopToolBar.Controls.Add(TextLocationBar)
        PanelTopToolBar.Controls.Add(Label1)
        resources.ApplyResources(PanelTopToolBar, "PanelTopToolBar")
        PanelTopToolBar.Name = "PanelTopToolBar"
        ' 
        ' TextLocationBar
        ' 
        TextLocationBar.BackColor = Drawing.Color.White
        resources.ApplyResources(TextLocationBar, "TextLocationBar")
        TextLocationBar.Name = "TextLocationBar"
        TextLocationBar.ReadOnly = True
        ' 
        ' Label1
        ' 
        resources.ApplyResources(Label1, "Label1")
        Label1.Name = "Label1"
        ' 
        ' PanelButtons
        ' 
        PanelButtons.Controls.Add(siteNavMenuStrip)
        resources.ApplyResources(PanelButtons, "PanelButtons")
        PanelButtons.Name = "PanelButtons"
        ' 
        ' siteNavMenuStrip
        ' 
        siteNavMenuStrip.Items.AddRange(New ToolStripItem() {ViewToolStripMenuItem, EditToolStripMenuItem})
        resources.ApplyResources(siteNavMenuStrip, "siteNavMenuStrip")
        siteNavMenuStrip.Name = "siteNavMenuStrip"
        ' 
        ' ViewToolStripMenuItem
        ' 
        ViewToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {SitesToolStripMenuItem, FoldersToolStripMenuItem, AssetsToolStripMenuItem})
        ViewToolStripMenuItem.Name = "ViewToolStripMenuItem"
        resources.ApplyResources(ViewToolStripMenuItem, "ViewToolStripMenuItem")
        ' 
        ' SitesToolStripMenuItem
        ' 
        SitesToolStripMenuItem.CheckOnClick = True
        SitesToolStripMenuItem.Name = "SitesToolStripMenuItem"
        resources.ApplyResources(SitesToolStripMenuItem, "SitesToolStripMenuItem")
        ' 
        ' FoldersToolStripMenuItem
        ' 
        FoldersToolStripMenuItem.Checked = True
        FoldersToolStripMenuItem.CheckOnClick = True
        FoldersToolStripMenuItem.CheckState = CheckState.Checked
        FoldersToolStripMenuItem.Name = "FoldersToolStripMenuItem"
        resources.ApplyResources(FoldersToolStripMenuItem, "FoldersToolStripMenuItem")
        ' 
        ' AssetsToolStripMenuItem
        ' 
        AssetsToolStripMenuItem.Checked = True
        AssetsToolStripMenuItem.CheckOnClick = True
        AssetsToolStripMenuItem.CheckState = CheckState.Checked
        AssetsToolStripMenuItem.Name = "AssetsToolStripMenuItem"
        resources.ApplyResources(AssetsToolStripMenuItem, "AssetsToolStripMenuItem")
        ' 
        ' EditToolStripMenuItem
        ' 
        EditToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {SelectAllToolStripMenuItem})
        EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        resources.ApplyResources(EditToolStripMenuItem, "EditToolStripMenuItem")
        ' 
        ' SelectAllToolStripMenuItem
        ' 
        SelectAllToolStripMenuItem.Name = "SelectAllToolStripMenuItem"
        resources.ApplyResources(SelectAllToolStripMenuItem, "SelectAllToolStripMenuItem")
        ' 
        ' PanelNavigation
        ' 
        PanelNavigation.BackColor = SystemColors.Control
        PanelNavigation.Controls.Add(PanelFpsControls)
        PanelNavigation.Controls.Add(Splitter2)
        PanelNavigation.Controls.Add(PanelTree)
        PanelNavigation.Controls.Add(Splitter1)
        PanelNavigation.Controls.Add(PanelSites)
        resources.ApplyResources(PanelNavigation, "PanelNavigation")
        PanelNavigation.Name = "PanelNavigation"
        ' 
        ' PanelFpsControls
        ' 
        PanelFpsControls.Controls.Add(pnlEAMCapture)
        PanelFpsControls.Controls.Add(pnlSelectionInfo)
        PanelFpsControls.Controls.Add(fpsSegmentsAndAssets)
        PanelFpsControls.Controls.Add(PanelfpsButtons)
        resources.ApplyResources(PanelFpsControls, "PanelFpsControls")
        PanelFpsControls.Name = "PanelFpsControls"
        ' 
        ' pnlEAMCapture
        ' 
        pnlEAMCapture.Controls.Add(lblEAMStatus)
        pnlEAMCapture.Controls.Add(progressBarEAMCapture)
        resources.ApplyResources(pnlEAMCapture, "pnlEAMCapture")
        pnlEAMCapture.Name = "pnlEAMCapture"
        ' 
        ' lblEAMStatus
        ' 
        resources.ApplyResources(lblEAMStatus, "lblEAMStatus")
        lblEAMStatus.Name = "lblEAMStatus"
        ' 
        ' progressBarEAMCapture
        ' 
        resources.ApplyResources(progressBarEAMCapture, "progressBarEAMCapture")
        progressBarEAMCapture.Name = "progressBarEAMCapture"
        ' 
        ' pnlSelectionInfo
        ' 
        resources.ApplyResources(pnlSelectionInfo, "pnlSelectionInfo")
        pnlSelectionInfo.BackColor = SystemColors.ControlLightLight
        pnlSelectionInfo.BorderStyle = BorderStyle.FixedSingle
        pnlSelectionInfo.Controls.Add(LastMceTestControl1)
        pnlSelectionInfo.Controls.Add(LastEmaxTestControl1)
        pnlSelectionInfo.Controls.Add(pnlTestSetup)
        pnlSelectionInfo.Controls.Add(pnlNameplate)
        pnlSelectionInfo.Name = "pnlSelectionInfo"
        ' 
        ' LastMceTestControl1
        ' 
        LastMceTestControl1.BackColor = SystemColors.Control
        resources.ApplyResources(LastMceTestControl1, "LastMceTestControl1")
        LastMceTestControl1.Name = "LastMceTestControl1"
        LastMceTestControl1.References = Nothing
        LastMceTestControl1.SelectedAsset = Nothing
        LastMceTestControl1.SeverityColor = Drawing.Color.Empty
        LastMceTestControl1.SeverityName = Nothing
        LastMceTestControl1.SeverityRank = 0
        ' 
        ' LastEmaxTestControl1
        ' 
        LastEmaxTestControl1.BackColor = SystemColors.Control
        resources.ApplyResources(LastEmaxTestControl1, "LastEmaxTestControl1")
        LastEmaxTestControl1.Name = "LastEmaxTestControl1"
        LastEmaxTestControl1.References = Nothing
        LastEmaxTestControl1.SelectedAsset = Nothing
        LastEmaxTestControl1.SeverityColor = Drawing.Color.Empty
        LastEmaxTestControl1.SeverityName = Nothing
        LastEmaxTestControl1.SeverityRank = 0
        ' 
        ' pnlTestSetup
        ' 
        pnlTestSetup.BackColor = SystemColors.ControlLightLight
        resources.ApplyResources(pnlTestSetup, "pnlTestSetup")
        pnlTestSetup.Name = "pnlTestSetup"
        ' 
        ' pnlNameplate
        ' 
        pnlNameplate.BackColor = SystemColors.ControlLightLight
        resources.ApplyResources(pnlNameplate, "pnlNameplate")
        pnlNameplate.Name = "pnlNameplate"
        ' 
        ' fpsSegmentsAndAssets
        ' 
        resources.ApplyResources(fpsSegmentsAndAssets, "fpsSegmentsAndAssets")
        fpsSegmentsAndAssets.BackColor = Drawing.Color.FromArgb(CByte(255), CByte(255), CByte(192))
        fpsSegmentsAndAssets.BorderStyle = BorderStyle.FixedSingle
        fpsSegmentsAndAssets.ButtonDrawMode = FarPoint.Win.Spread.ButtonDrawModes.CurrentRow
        fpsSegmentsAndAssets.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        fpsSegmentsAndAssets.Name = "fpsSegmentsAndAssets"
        fpsSegmentsAndAssets.SelectionBlockOptions = FarPoint.Win.Spread.SelectionBlockOptions.Rows
        fpsSegmentsAndAssets.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {fpsSegmentsAndAssets_Sheet1})
        fpsSegmentsAndAssets.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        ' 
        ' fpsSegmentsAndAssets_Sheet1
        ' 
        fpsSegmentsAndAssets_Sheet1.Reset()
        fpsSegmentsAndAssets_Sheet1.SheetName = "Sheet1"
        ' Formulas and custom names must be loaded with R1C1 reference style
        fpsSegmentsAndAssets_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        fpsSegmentsAndAssets_Sheet1.ColumnCount = 0
        fpsSegmentsAndAssets_Sheet1.RowCount = 0
        fpsSegmentsAndAssets_Sheet1.ActiveColumnIndex = -1
        fpsSegmentsAndAssets_Sheet1.ActiveRowIndex = -1
        fpsSegmentsAndAssets_Sheet1.ActiveSkin = New FarPoint.Win.Spread.SheetSkin("WatchList1", Color.White, Color.Empty, Color.Empty, Color.LightGray, FarPoint.Win.Spread.GridLines.None, Color.Empty, Color.Empty, Color.Empty, Color.Empty, Color.Empty, Color.Empty, Color.WhiteSmoke, Color.Empty, False, False, False, False, False, True, False, True, Nothing, Nothing, Nothing, Nothing, Nothing)
        fpsSegmentsAndAssets_Sheet1.ColumnFooter.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        fpsSegmentsAndAssets_Sheet1.ColumnFooter.DefaultStyle.NoteIndicatorColor = Color.Red
        fpsSegmentsAndAssets_Sheet1.ColumnFooter.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        fpsSegmentsAndAssets_Sheet1.ColumnFooterSheetCornerStyle.NoteIndicatorColor = Color.Red
        fpsSegmentsAndAssets_Sheet1.ColumnHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        fpsSegmentsAndAssets_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = Color.Red
        fpsSegmentsAndAssets_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        fpsSegmentsAndAssets_Sheet1.ColumnHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        fpsSegmentsAndAssets_Sheet1.ColumnHeader.Rows.Get(0).Height = 15F
        fpsSegmentsAndAssets_Sheet1.DataAutoCellTypes = False
        fpsSegmentsAndAssets_Sheet1.DefaultStyle.Font = New Drawing.Font("Microsoft Sans Serif", 8F)
        fpsSegmentsAndAssets_Sheet1.DefaultStyle.NoteIndicatorColor = Color.Red
        fpsSegmentsAndAssets_Sheet1.DefaultStyle.Parent = "DataAreaDefault"
        fpsSegmentsAndAssets_Sheet1.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        fpsSegmentsAndAssets_Sheet1.FilterBar.DefaultStyle.BackColor = Color.FromArgb(CByte(211), CByte(220), CByte(233))
        fpsSegmentsAndAssets_Sheet1.FilterBar.DefaultStyle.ForeColor = SystemColors.ControlText
        fpsSegmentsAndAssets_Sheet1.FilterBar.DefaultStyle.NoteIndicatorColor = Color.Red
        fpsSegmentsAndAssets_Sheet1.FilterBar.DefaultStyle.Parent = "FilterBarEnhanced"
        fpsSegmentsAndAssets_Sheet1.FilterBar.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Off
        fpsSegmentsAndAssets_Sheet1.FilterBarHeaderStyle.BackColor = Color.FromArgb(CByte(228), CByte(236), CByte(247))
        fpsSegmentsAndAssets_Sheet1.FilterBarHeaderStyle.ForeColor = SystemColors.ControlText
        fpsSegmentsAndAssets_Sheet1.FilterBarHeaderStyle.NoteIndicatorColor = Color.Red
        fpsSegmentsAndAssets_Sheet1.FilterBarHeaderStyle.Parent = "RowHeaderEnhanced"
        fpsSegmentsAndAssets_Sheet1.FilterBarHeaderStyle.VisualStyles = FarPoint.Win.VisualStyles.Off
        fpsSegmentsAndAssets_Sheet1.OperationMode = FarPoint.Win.Spread.OperationMode.ExtendedSelect
        fpsSegmentsAndAssets_Sheet1.RowHeader.Columns.Default.Resizable = False
        fpsSegmentsAndAssets_Sheet1.RowHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        fpsSegmentsAndAssets_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = Color.Red
        fpsSegmentsAndAssets_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault"
        fpsSegmentsAndAssets_Sheet1.RowHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        fpsSegmentsAndAssets_Sheet1.Rows.Default.Height = 18F
        fpsSegmentsAndAssets_Sheet1.SelectionPolicy = FarPoint.Win.Spread.Model.SelectionPolicy.MultiRange
        fpsSegmentsAndAssets_Sheet1.SelectionUnit = FarPoint.Win.Spread.Model.SelectionUnit.Row
        fpsSegmentsAndAssets_Sheet1.SheetCornerStyle.NoteIndicatorColor = Color.Red
        ' 
        ' PanelfpsButtons
        ' 
        PanelfpsButtons.Controls.Add(PanelStatus)
        PanelfpsButtons.Controls.Add(PanelSelectAndDragButtons)
        resources.ApplyResources(PanelfpsButtons, "PanelfpsButtons")
        PanelfpsButtons.Name = "PanelfpsButtons"
        ' 
        ' PanelStatus
        ' 
        PanelStatus.Controls.Add(azureBusPanel)
        PanelStatus.Controls.Add(LabelFolderCount)
        PanelStatus.Controls.Add(LabelAssetCount)
        PanelStatus.Controls.Add(LabelSelectedCount)
        resources.ApplyResources(PanelStatus, "PanelStatus")
        PanelStatus.Name = "PanelStatus"
        ' 
        ' azureBusPanel
        ' 
        resources.ApplyResources(azureBusPanel, "azureBusPanel")
        azureBusPanel.Name = "azureBusPanel"
        ' 
        ' LabelFolderCount
        ' 
        resources.ApplyResources(LabelFolderCount, "LabelFolderCount")
        LabelFolderCount.Name = "LabelFolderCount"
        ' 
        ' LabelAssetCount
        ' 
        resources.ApplyResources(LabelAssetCount, "LabelAssetCount")
        LabelAssetCount.Name = "LabelAssetCount"
        ' 
        ' LabelSelectedCount
        ' 
        resources.ApplyResources(LabelSelectedCount, "LabelSelectedCount")
        LabelSelectedCount.Name = "LabelSelectedCount"
        ' 
        ' PanelSelectAndDragButtons
        ' 
        PanelSelectAndDragButtons.Controls.Add(ButtonDragSelectedItems)
        PanelSelectAndDragButtons.Controls.Add(ButtonSelectAll)
        resources.ApplyResources(PanelSelectAndDragButtons, "PanelSelectAndDragButtons")
        PanelSelectAndDragButtons.Name = "PanelSelectAndDragButtons"
        ' 
        ' ButtonDragSelectedItems
        ' 
        ButtonDragSelectedItems.BackColor = Drawing.Color.Transparent
        resources.ApplyResources(ButtonDragSelectedItems, "ButtonDragSelectedItems")
        ButtonDragSelectedItems.Name = "ButtonDragSelectedItems"
        ButtonDragSelectedItems.UseVisualStyleBackColor = False
        ' 
        ' ButtonSelectAll
        ' 
        ButtonSelectAll.BackColor = Drawing.Color.Transparent
        resources.ApplyResources(ButtonSelectAll, "ButtonSelectAll")
        ButtonSelectAll.Name = "ButtonSelectAll"
        ButtonSelectAll.UseVisualStyleBackColor = False
        ' 
        ' Splitter2
        ' 
        resources.ApplyResources(Splitter2, "Splitter2")
        Splitter2.Name = "Splitter2"
        Splitter2.TabStop = False
        ' 
        ' PanelTree
        ' 
        PanelTree.BackColor = SystemColors.Control
        PanelTree.Controls.Add(TreeViewSegment)
        resources.ApplyResources(PanelTree, "PanelTree")
        PanelTree.Name = "PanelTree"
        ' 
        ' TreeViewSegment
        ' 
        TreeViewSegment.BorderStyle = BorderStyle.FixedSingle
        TreeViewSegment.ContextMenu = ContextMenu1
        resources.ApplyResources(TreeViewSegment, "TreeViewSegment")
        TreeViewSegment.HideSelection = False
        TreeViewSegment.Name = "TreeViewSegment"
        TreeViewSegment.Nodes.AddRange(New TreeNode() {(CType(resources.GetObject("TreeViewSegment.Nodes"), TreeNode)), (CType(resources.GetObject("TreeViewSegment.Nodes1"), TreeNode)), (CType(resources.GetObject("TreeViewSegment.Nodes2"), TreeNode)), (CType(resources.GetObject("TreeViewSegment.Nodes3"), TreeNode))})
        ' 
        ' ContextMenu1
        ' 
        ContextMenu1.MenuItems.AddRange(New MenuItem() {MenuItem1, MenuItem2, MenuItem3})
        ' 
        ' MenuItem1
        ' 
        MenuItem1.Index = 0
        resources.ApplyResources(MenuItem1, "MenuItem1")
        ' 
        ' MenuItem2
        ' 
        MenuItem2.Index = 1
        resources.ApplyResources(MenuItem2, "MenuItem2")
        ' 
        ' MenuItem3
        ' 
        MenuItem3.Index = 2
        resources.ApplyResources(MenuItem3, "MenuItem3")
        ' 
        ' Splitter1
        ' 
        resources.ApplyResources(Splitter1, "Splitter1")
        Splitter1.Name = "Splitter1"
        Splitter1.TabStop = False
        ' 
        ' PanelSites
        ' 
        PanelSites.BackColor = SystemColors.Control
        PanelSites.Controls.Add(TreeViewRS)
        resources.ApplyResources(PanelSites, "PanelSites")
        PanelSites.Name = "PanelSites"
        ' 
        ' TreeViewRS
        ' 
        TreeViewRS.BorderStyle = BorderStyle.FixedSingle
        TreeViewRS.ContextMenu = contextMenuSite
        resources.ApplyResources(TreeViewRS, "TreeViewRS")
        TreeViewRS.HideSelection = False
        TreeViewRS.Name = "TreeViewRS"
        TreeViewRS.Nodes.AddRange(New TreeNode() {(CType(resources.GetObject("TreeViewRS.Nodes"), TreeNode)), (CType(resources.GetObject("TreeViewRS.Nodes1"), TreeNode)), (CType(resources.GetObject("TreeViewRS.Nodes2"), TreeNode)), (CType(resources.GetObject("TreeViewRS.Nodes3"), TreeNode))})
        ' 
        ' contextMenuSite
        ' 
        contextMenuSite.MenuItems.AddRange(New MenuItem() {menuItemAddFolder, menuItemAddSegment})
        ' 
        ' menuItemAddFolder
        ' 
        menuItemAddFolder.Index = 0
        resources.ApplyResources(menuItemAddFolder, "menuItemAddFolder")
        ' 
        ' menuItemAddSegment
        ' 
        menuItemAddSegment.Index = 1
        resources.ApplyResources(menuItemAddSegment, "menuItemAddSegment")
        ' 
        ' ImageListTree
        ' 
        ImageListTree.ColorDepth = ColorDepth.Depth32Bit
        resources.ApplyResources(ImageListTree, "ImageListTree")
        ImageListTree.TransparentColor = Drawing.Color.Transparent
        ' 
        ' ToolTip1
        ' 
        ToolTip1.AutomaticDelay = 1000
        ToolTip1.AutoPopDelay = 10000
        ToolTip1.InitialDelay = 1000
        ToolTip1.ReshowDelay = 1000
        ToolTip1.ShowAlways = True
        ' 
        ' azureToolTip
        ' 
        azureToolTip.IsBalloon = True
        azureToolTip.ShowAlways = True
        azureToolTip.ToolTipIcon = ToolTipIcon.Info
        ' 
        ' FormSiteNavigator
        ' 
        resources.ApplyResources(Me, "$this")
        BackColor = SystemColors.Control
        Controls.Add(PanelNavigation)
        Controls.Add(PanelTop)
        MainMenuStrip = siteNavMenuStrip
        Name = "FormSiteNavigator"
        PanelTop.ResumeLayout(False)
        PanelTypes.ResumeLayout(False)
        PanelTopToolBar.ResumeLayout(False)
        PanelTopToolBar.PerformLayout()
        PanelButtons.ResumeLayout(False)
        PanelButtons.PerformLayout()
        siteNavMenuStrip.ResumeLayout(False)
        siteNavMenuStrip.PerformLayout()
        PanelNavigation.ResumeLayout(False)
        PanelFpsControls.ResumeLayout(False)
        pnlEAMCapture.ResumeLayout(False)
        pnlEAMCapture.PerformLayout()
        pnlSelectionInfo.ResumeLayout(False)
        CType(Me.fpsSegmentsAndAssets, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpsSegmentsAndAssets_Sheet1, ComponentModel.ISupportInitialize).EndInit()
        PanelfpsButtons.ResumeLayout(False)
        PanelStatus.ResumeLayout(False)
        PanelSelectAndDragButtons.ResumeLayout(False)
        PanelTree.ResumeLayout(False)
        PanelSites.ResumeLayout(False)
        ResumeLayout(False)
    End Sub


#Region "Locals - Set up Tooltips and Handlers"
    ''' <summary>
    ''' Exceptions here are caught silently, so handlers attached before a failing line stay
    ''' attached while the later ones, including the grid's context menu, are skipped.
    ''' </summary>
    Private Sub SETUP_AddHandlers()
        Try
            AddHandler Me.ButtonSelectAll.Click, AddressOf ButtonSelectAll_Click
            AddHandler Me.ButtonDragSelectedItems.MouseDown, AddressOf ButtonDragSelectedItems_MouseDown
            AddHandler Me.fpsSegmentsAndAssets.SelectionChanged, AddressOf fpsSegmentsAndAssets_Event_SelectionChanged
            AddHandler Me.fpsSegmentsAndAssets.SelectionChanging, AddressOf fpsSegmentsAndAssets_Event_SelectionChanging
            AddHandler Me.fpsSegmentsAndAssets.CellDoubleClick, AddressOf fpsSegmentsAndAssets_Event_CellDoubleClick
            AddHandler Me.fpsSegmentsAndAssets.AutoSortedColumn, AddressOf fpsSegmentsAndAssets_Event_AutoSortedColumn
            AddHandler Me.fpsSegmentsAndAssets.MouseEnter, AddressOf fpsSegmentsAndAssets_Event_MouseEnter
            AddHandler Me.fpsSegmentsAndAssets.MouseLeave, AddressOf fpsSegmentsAndAssets_Event_MouseLeave
            AddHandler Me.fpsSegmentsAndAssets.MouseDown, AddressOf fpsSegmentsAndAssets_Event_MouseDown
            ' Only when the enterprise override check passes does the grid accept drops; otherwise
            ' no drag handlers are attached.
            If enterpriseOverride.isIDAEnterpriseOverride(UI.Licensing.EnterpriseID) Then
                Me.fpsSegmentsAndAssets.AllowDrop = True
                AddHandler Me.fpsSegmentsAndAssets.DragDrop, AddressOf fpsSegmentsAndAssets_DragDrop
                AddHandler Me.fpsSegmentsAndAssets.DragEnter, AddressOf fpsSegmentsAndAssets_DragEnter
            End If

            ' The grid shares ContextMenu1 with TreeViewSegment, so both show the same three
            ' items.
            Me.fpsSegmentsAndAssets.ContextMenu = Me.ContextMenu1
        Catch ex As Exception
        End Try
    End Sub

    Private Sub SETUP_ToolTips()
        Try

            ' Unlike SETUP_AddHandlers, failures here are reported through Debug.DisplayError.
            ToolTip1.SetToolTip(Me.ButtonSelectAll, MultiLang.Translate("Select All"))
            ToolTip1.Active = True
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
#End Region 'Locals - Set up Tooltips and Handlers

End Class
End Namespace
