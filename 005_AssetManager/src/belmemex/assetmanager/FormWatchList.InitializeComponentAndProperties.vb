' Builds the watch-list window and its menu. InitializeComponent lays out a split container: the
' left side holds list add/remove buttons, a drag-enabled tree and a read-only summary box. The
' right side holds item buttons, an ordering panel, count labels and a multi-row-select grid that
' allows row moves and drops. Write-only setters and paired get/set properties copy values from
' callers into private fields for the form's code to use. initMenu fills the existing _menuBar
' with translated File and Edit items, each wired to a handler, and attaches it to the form.
Namespace belmemex.assetmanager
Partial Public Class FormWatchList
    Inherits Global.belmemex.util.BelmemexForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormWatchList))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.PanelTopMain = New System.Windows.Forms.Panel()
        Me.PanelOrder = New System.Windows.Forms.Panel()
        Me.btnItemDown = New System.Windows.Forms.Button()
        Me.btnAcceptOrderChange = New System.Windows.Forms.Button()
        Me.txtOrder = New System.Windows.Forms.TextBox()
        Me.lblCurrentOrder = New System.Windows.Forms.Label()
        Me.btnItemUp = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnUpdateList = New System.Windows.Forms.Button()
        Me.btnRemoveItem = New System.Windows.Forms.Button()
        Me.btnAddItem = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnRemoveList = New System.Windows.Forms.Button()
        Me.btnAddList = New System.Windows.Forms.Button()
        Me.fpList = New FarPoint.Win.Spread.FpSpread()
        Me.fpList_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.PanelfpsButtons = New System.Windows.Forms.Panel()
        Me.revertOrderBtn = New System.Windows.Forms.Button()
        Me.LabelAssetCount = New System.Windows.Forms.Label()
        Me.LabelSelectedCount = New System.Windows.Forms.Label()
        Me.ButtonSelectAll = New System.Windows.Forms.Button()
        Me.rtfSummary = New System.Windows.Forms.RichTextBox()
        Me.TreeViewLeft = New System.Windows.Forms.TreeView()
        Me.PanelLeftTop = New System.Windows.Forms.Panel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.PanelTopMain.SuspendLayout()
        Me.PanelOrder.SuspendLayout()
        CType(Me.fpList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpList_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelfpsButtons.SuspendLayout()
        Me.PanelLeftTop.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "worldh.ico")
        '
        'PanelTopMain
        '
        Me.PanelTopMain.BackColor = System.Drawing.SystemColors.Control
        Me.PanelTopMain.Controls.Add(Me.PanelOrder)
        Me.PanelTopMain.Controls.Add(Me.btnUpdateList)
        Me.PanelTopMain.Controls.Add(Me.btnRemoveItem)
        Me.PanelTopMain.Controls.Add(Me.btnAddItem)
        resources.ApplyResources(Me.PanelTopMain, "PanelTopMain")
        Me.PanelTopMain.Name = "PanelTopMain"
        '
        'PanelOrder
        '
        resources.ApplyResources(Me.PanelOrder, "PanelOrder")
        Me.PanelOrder.Controls.Add(Me.btnItemDown)
        Me.PanelOrder.Controls.Add(Me.btnAcceptOrderChange)
        Me.PanelOrder.Controls.Add(Me.txtOrder)
        Me.PanelOrder.Controls.Add(Me.lblCurrentOrder)
        Me.PanelOrder.Controls.Add(Me.btnItemUp)
        Me.PanelOrder.Controls.Add(Me.Label1)
        Me.PanelOrder.Name = "PanelOrder"
        '
        'btnItemDown
        '
        Me.btnItemDown.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.btnItemDown, "btnItemDown")
        Me.btnItemDown.Name = "btnItemDown"
        Me.ToolTip1.SetToolTip(Me.btnItemDown, resources.GetString("btnItemDown.ToolTip"))
        Me.btnItemDown.UseVisualStyleBackColor = False
        '
        'btnAcceptOrderChange
        '
        Me.btnAcceptOrderChange.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.btnAcceptOrderChange, "btnAcceptOrderChange")
        Me.btnAcceptOrderChange.Name = "btnAcceptOrderChange"
        Me.ToolTip1.SetToolTip(Me.btnAcceptOrderChange, resources.GetString("btnAcceptOrderChange.ToolTip"))
        Me.btnAcceptOrderChange.UseVisualStyleBackColor = False
        '
        'txtOrder
        '
        resources.ApplyResources(Me.txtOrder, "txtOrder")
        Me.txtOrder.Name = "txtOrder"
        '
        'lblCurrentOrder
        '
        resources.ApplyResources(Me.lblCurrentOrder, "lblCurrentOrder")
        Me.lblCurrentOrder.Name = "lblCurrentOrder"
        '
        'btnItemUp
        '
        Me.btnItemUp.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.btnItemUp, "btnItemUp")
        Me.btnItemUp.Name = "btnItemUp"
        Me.ToolTip1.SetToolTip(Me.btnItemUp, resources.GetString("btnItemUp.ToolTip"))
        Me.btnItemUp.UseVisualStyleBackColor = False
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'btnUpdateList
        '
        Me.btnUpdateList.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.btnUpdateList, "btnUpdateList")
        Me.btnUpdateList.Name = "btnUpdateList"
        Me.ToolTip1.SetToolTip(Me.btnUpdateList, resources.GetString("btnUpdateList.ToolTip"))
        Me.btnUpdateList.UseVisualStyleBackColor = False
        '
        'btnRemoveItem
        '
        Me.btnRemoveItem.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.btnRemoveItem, "btnRemoveItem")
        Me.btnRemoveItem.Name = "btnRemoveItem"
        Me.btnRemoveItem.UseVisualStyleBackColor = False
        '
        'btnAddItem
        '
        Me.btnAddItem.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.btnAddItem, "btnAddItem")
        Me.btnAddItem.Name = "btnAddItem"
        Me.btnAddItem.UseVisualStyleBackColor = False
        '
        'ToolTip1
        '
        Me.ToolTip1.AutomaticDelay = 0
        Me.ToolTip1.AutoPopDelay = 0
        Me.ToolTip1.InitialDelay = 0
        Me.ToolTip1.ReshowDelay = 0
        '
        'btnRemoveList
        '
        Me.btnRemoveList.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.btnRemoveList, "btnRemoveList")
        Me.btnRemoveList.Name = "btnRemoveList"
        Me.ToolTip1.SetToolTip(Me.btnRemoveList, resources.GetString("btnRemoveList.ToolTip"))
        Me.btnRemoveList.UseVisualStyleBackColor = False
        '
        'btnAddList
        '
        Me.btnAddList.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.btnAddList, "btnAddList")
        Me.btnAddList.Name = "btnAddList"
        Me.ToolTip1.SetToolTip(Me.btnAddList, resources.GetString("btnAddList.ToolTip"))
        Me.btnAddList.UseVisualStyleBackColor = False
        '
        'fpList
        '
        resources.ApplyResources(Me.fpList, "fpList")
        Me.fpList.AllowDrop = True
        Me.fpList.AllowRowMove = True
        Me.fpList.BackColor = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.fpList.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.fpList.ButtonDrawMode = FarPoint.Win.Spread.ButtonDrawModes.CurrentRow
        Me.fpList.HorizontalScrollBarHeight = 15
        Me.fpList.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.fpList.Name = "fpList"
        Me.fpList.SelectionBlockOptions = FarPoint.Win.Spread.SelectionBlockOptions.Columns
        Me.fpList.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.fpList_Sheet1})
        Me.fpList.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'fpList_Sheet1
        '
        Me.fpList_Sheet1.Reset()
        Me.fpList_Sheet1.SheetName = "Sheet1"
        Me.fpList_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.fpList_Sheet1.ColumnCount = 0
        Me.fpList_Sheet1.RowCount = 0
        Me.fpList_Sheet1.ActiveColumnIndex = -1
        Me.fpList_Sheet1.ActiveRowIndex = -1
        Me.fpList_Sheet1.ActiveSkin = New FarPoint.Win.Spread.SheetSkin("WatchList1", System.Drawing.Color.White, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.LightGray, FarPoint.Win.Spread.GridLines.None, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.WhiteSmoke, System.Drawing.Color.Empty, False, False, False, False, False, True, False, True, Nothing, Nothing, Nothing, Nothing, Nothing)
        Me.fpList_Sheet1.ColumnFooter.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.fpList_Sheet1.ColumnFooter.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.fpList_Sheet1.ColumnFooter.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.fpList_Sheet1.ColumnFooterSheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.fpList_Sheet1.ColumnHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.fpList_Sheet1.ColumnHeader.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fpList_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.fpList_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.fpList_Sheet1.ColumnHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.fpList_Sheet1.ColumnHeader.Rows.Get(0).Height = 15.0!
        Me.fpList_Sheet1.DataAutoCellTypes = False
        Me.fpList_Sheet1.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fpList_Sheet1.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.fpList_Sheet1.DefaultStyle.Parent = "DataAreaDefault"
        Me.fpList_Sheet1.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.fpList_Sheet1.FilterBar.DefaultStyle.BackColor = System.Drawing.Color.FromArgb(211, 220, 233)
        Me.fpList_Sheet1.FilterBar.DefaultStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fpList_Sheet1.FilterBar.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.fpList_Sheet1.FilterBar.DefaultStyle.Parent = "FilterBarEnhanced"
        Me.fpList_Sheet1.FilterBar.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.fpList_Sheet1.FilterBarHeaderStyle.BackColor = System.Drawing.Color.FromArgb(228, 236, 247)
        Me.fpList_Sheet1.FilterBarHeaderStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fpList_Sheet1.FilterBarHeaderStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.fpList_Sheet1.FilterBarHeaderStyle.Parent = "RowHeaderEnhanced"
        Me.fpList_Sheet1.FilterBarHeaderStyle.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.fpList_Sheet1.OperationMode = FarPoint.Win.Spread.OperationMode.ExtendedSelect
        Me.fpList_Sheet1.RowHeader.Columns.Default.Resizable = False
        Me.fpList_Sheet1.RowHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.fpList_Sheet1.RowHeader.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fpList_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.fpList_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.fpList_Sheet1.RowHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.fpList_Sheet1.Rows.Default.Height = 18.0!
        Me.fpList_Sheet1.SelectionPolicy = FarPoint.Win.Spread.Model.SelectionPolicy.MultiRange
        Me.fpList_Sheet1.SelectionUnit = FarPoint.Win.Spread.Model.SelectionUnit.Row
        Me.fpList_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        '
        'PanelfpsButtons
        '
        Me.PanelfpsButtons.Controls.Add(Me.revertOrderBtn)
        Me.PanelfpsButtons.Controls.Add(Me.LabelAssetCount)
        Me.PanelfpsButtons.Controls.Add(Me.LabelSelectedCount)
        Me.PanelfpsButtons.Controls.Add(Me.ButtonSelectAll)
        resources.ApplyResources(Me.PanelfpsButtons, "PanelfpsButtons")
        Me.PanelfpsButtons.Name = "PanelfpsButtons"
        '
        'revertOrderBtn
        '
        Me.revertOrderBtn.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.revertOrderBtn, "revertOrderBtn")
        Me.revertOrderBtn.Name = "revertOrderBtn"
        Me.revertOrderBtn.UseVisualStyleBackColor = False
        '
        'LabelAssetCount
        '
        resources.ApplyResources(Me.LabelAssetCount, "LabelAssetCount")
        Me.LabelAssetCount.Name = "LabelAssetCount"
        '
        'LabelSelectedCount
        '
        resources.ApplyResources(Me.LabelSelectedCount, "LabelSelectedCount")
        Me.LabelSelectedCount.Name = "LabelSelectedCount"
        '
        'ButtonSelectAll
        '
        Me.ButtonSelectAll.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.ButtonSelectAll, "ButtonSelectAll")
        Me.ButtonSelectAll.Name = "ButtonSelectAll"
        Me.ButtonSelectAll.UseVisualStyleBackColor = False
        '
        'rtfSummary
        '
        Me.rtfSummary.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.rtfSummary, "rtfSummary")
        Me.rtfSummary.Name = "rtfSummary"
        Me.rtfSummary.ReadOnly = True
        '
        'TreeViewLeft
        '
        Me.TreeViewLeft.AllowDrop = True
        resources.ApplyResources(Me.TreeViewLeft, "TreeViewLeft")
        Me.TreeViewLeft.ItemHeight = 16
        Me.TreeViewLeft.Name = "TreeViewLeft"
        '
        'PanelLeftTop
        '
        Me.PanelLeftTop.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelLeftTop.Controls.Add(Me.btnRemoveList)
        Me.PanelLeftTop.Controls.Add(Me.btnAddList)
        resources.ApplyResources(Me.PanelLeftTop, "PanelLeftTop")
        Me.PanelLeftTop.Name = "PanelLeftTop"
        '
        'SplitContainer1
        '
        resources.ApplyResources(Me.SplitContainer1, "SplitContainer1")
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.rtfSummary)
        Me.SplitContainer1.Panel1.Controls.Add(Me.TreeViewLeft)
        Me.SplitContainer1.Panel1.Controls.Add(Me.PanelLeftTop)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelfpsButtons)
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelTopMain)
        Me.SplitContainer1.Panel2.Controls.Add(Me.fpList)
        '
        'FormWatchList
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "FormWatchList"
        Me.PanelTopMain.ResumeLayout(False)
        Me.PanelOrder.ResumeLayout(False)
        Me.PanelOrder.PerformLayout()
        CType(Me.fpList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpList_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelfpsButtons.ResumeLayout(False)
        Me.PanelLeftTop.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' The setTemplate setters only copy caller values into private fields, with no getter and no
    ''' checks. The creation date stays a String and is never parsed here.
    ''' </summary>
    Public WriteOnly Property setTemplateName As String
        Set(ByVal value As String)
            _tmpName = value
        End Set
    End Property
    Public WriteOnly Property setTemplateCreatorName As String
        Set(ByVal value As String)
            _tmpCreatorName = value
        End Set
    End Property
    Public WriteOnly Property setTemplateDateCreated As String
        Set(ByVal value As String)
            _tmpDateCreated = value
        End Set
    End Property
    Public WriteOnly Property setTemplateIsShared As Boolean
        Set(ByVal value As Boolean)
            _tmpIsShared = value
        End Set
    End Property
    Public WriteOnly Property setTemplateDescription As String
        Set(ByVal value As String)
            _tmpDescription = value
        End Set
    End Property
    Public WriteOnly Property setTemplateSiteName As String
        Set(ByVal value As String)
            _tmpSiteName = value
        End Set
    End Property
    Public WriteOnly Property setTemplateSiteCode As String
        Set(ByVal value As String)
            _tmpSiteCode = value
        End Set
    End Property
    ''' <summary>
    ''' Read-only view of _isPassed. This property offers callers no way to change the flag.
    ''' </summary>
    Public ReadOnly Property isPassed() As Boolean
        Get
            Return _isPassed
        End Get
    End Property

    ''' <summary>
    ''' Stores the given location string as-is in _assemblyLocation.
    ''' </summary>
    Public WriteOnly Property setLocation() As String
        Set(ByVal Value As String)
            _assemblyLocation = Value
        End Set
    End Property

    ''' <summary>
    ''' Plain wrapper over _assetOrgSiteVal. Null or empty values pass through unchecked, and the
    ''' same holds for asset_name below.
    ''' </summary>
    Public Property asset_org_site As String
        Get
            Return _assetOrgSiteVal
        End Get
        Set(ByVal Value As String)
            _assetOrgSiteVal = Value
        End Set
    End Property

    Public Property asset_name() As String
        Get
            Return _assetNameVal
        End Get
        Set(ByVal Value As String)
            _assetNameVal = Value
        End Set
    End Property
    ''' <summary>
    ''' Needs _menuBar to be created before the call, since items are added to it and it is then
    ''' placed on the form.
    ''' </summary>
    Private Sub initMenu()
        Dim fileMenu As ToolStripMenuItem
        Dim filePrintPreviewMenu, filePrintMenu, fileShowInClipboardMenu, fileCloseMenu As ToolStripMenuItem
        Dim filePrintToExcelMenu As ToolStripMenuItem
        Dim modifyMenu As ToolStripMenuItem
        Dim modifySelectAllMenu As ToolStripMenuItem
        Dim itemUp, itemDown As ToolStripMenuItem


        ' initializing menus
        fileMenu = _menuBar.Items.Add("&" + Global.belmemex.util.MultiLang.Translate("File"))
        ' Captions are translated once, here, so each item keeps the text MultiLang returned at
        ' build time.
        filePrintPreviewMenu = New ToolStripMenuItem(Global.belmemex.util.MultiLang.Translate("Print Preview"), Nothing, AddressOf Me.printPreviewMenu_Click)
        filePrintMenu = New ToolStripMenuItem(Global.belmemex.util.MultiLang.Translate("Print"), Nothing, AddressOf Me.printMenu_Click)
        fileShowInClipboardMenu = New ToolStripMenuItem(Global.belmemex.util.MultiLang.Translate("Show In Clipboard"), Nothing, AddressOf showInClipBoardMenu_Click)
        ' Save and Refresh, like the Edit list and item entries, are kept in fields. The other
        ' items are locals and cannot be reached after this method returns.
        _menuSaveData = New ToolStripMenuItem(Global.belmemex.util.MultiLang.Translate("Save"), Nothing, AddressOf SaveData_Click)
        fileCloseMenu = New ToolStripMenuItem(Global.belmemex.util.MultiLang.Translate("Close"), Nothing, AddressOf closeMenu_Click)
        _menuRefresh = New ToolStripMenuItem(Global.belmemex.util.MultiLang.Translate("Refresh"), Nothing, AddressOf refresh_Click)
        filePrintToExcelMenu = New ToolStripMenuItem(Global.belmemex.util.MultiLang.Translate("Save Watchlist data to Excel"), Nothing, AddressOf toExcel_Click)
        ' The order of Add calls is the dropdown order: Refresh, Save, the print and Excel
        ' entries, then a separator before Close.
        With fileMenu.DropDownItems
            .Add(_menuRefresh)
            .Add(_menuSaveData)
            .Add(filePrintPreviewMenu)
            .Add(filePrintMenu)
            .Add(filePrintToExcelMenu)
            .Add(New ToolStripSeparator)
            .Add(fileCloseMenu)
        End With

        ' Unlike File, this caption gets no "&" prefix, so Edit has no Alt access key.
        modifyMenu = _menuBar.Items.Add(Global.belmemex.util.MultiLang.Translate("Edit"))

        ' Ctrl+N adds a list, Ctrl+Add (the keypad plus) adds an item, and Ctrl+A selects all.
        _menuAddList = New ToolStripMenuItem(Global.belmemex.util.MultiLang.Translate("Add WatchList"), Nothing, AddressOf btnAddList_click, Keys.Control Or Keys.N)
        _menuEditList = New ToolStripMenuItem(Global.belmemex.util.MultiLang.Translate("Edit Selected WatchList"), Nothing, AddressOf btnEditList_click)
        _menuCopyList = New ToolStripMenuItem(Global.belmemex.util.MultiLang.Translate("Copy Selected WatchList"), Nothing, AddressOf btnCopyList_click)
        _menuRemoveList = New ToolStripMenuItem(Global.belmemex.util.MultiLang.Translate("Delete Selected WatchList"), Nothing, AddressOf btnRemoveList_click)
        _menuAddListItem = New ToolStripMenuItem(Global.belmemex.util.MultiLang.Translate("Add Selected Item"), Nothing, AddressOf btnAddItem_click, Keys.Control Or Keys.Add)
        _menuRemoveListItem = New ToolStripMenuItem(Global.belmemex.util.MultiLang.Translate("Delete Selected Item"), Nothing, AddressOf btnRemoveItem_click)
        modifySelectAllMenu = New ToolStripMenuItem(Global.belmemex.util.MultiLang.Translate("Select All Items"), Nothing, AddressOf btnSelectAllItems_click, Keys.Control Or Keys.A)
        itemUp = New ToolStripMenuItem(Global.belmemex.util.MultiLang.Translate("UP"), Nothing, AddressOf btnItemUp_click)
        itemDown = New ToolStripMenuItem(Global.belmemex.util.MultiLang.Translate("DOWN"), Nothing, AddressOf btnItemDown_click)
        ' UP and DOWN are created and wired to handlers but hidden, so they never appear in the
        ' Edit menu.
        itemUp.Visible = False
        itemDown.Visible = False
        With modifyMenu.DropDownItems
            .Add(_menuAddList)
            .Add(_menuEditList)
            .Add(_menuCopyList)
            .Add(_menuRemoveList)
            .Add(New ToolStripSeparator)
            .Add(_menuAddListItem)
            .Add(_menuRemoveListItem)
            .Add(New ToolStripSeparator)
            .Add(modifySelectAllMenu)
            .Add(itemUp)
            .Add(itemDown)
        End With

        ' adding menus to control
        Me.Controls.Add(_menuBar)
        ' Setting MainMenuStrip marks _menuBar as the form's main menu strip.
        Me.MainMenuStrip = _menuBar
        Me.MainMenuStrip = _menuBar
        Me.Controls.Add(_menuBar)
        Me.MainMenuStrip = _menuBar
        Me.MainMenuStrip = _menuBar
    End Sub

End Class
End Namespace
