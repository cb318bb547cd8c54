Namespace belmemex.assetmanager
Partial Class FormWatchListLocal
    Inherits Global.belmemex.util.BelmemexForm

    Dim _assemblyLocation As String
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormWatchListLocal))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PanelOrder = New System.Windows.Forms.Panel()
        Me.lblCurrentOrder = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.containerSC = New System.Windows.Forms.SplitContainer()
        Me.leftPanelSC = New System.Windows.Forms.SplitContainer()
        Me.topLeftSC = New System.Windows.Forms.SplitContainer()
        Me.PanelLeftTop = New System.Windows.Forms.Panel()
        Me.cbFilterWL = New System.Windows.Forms.CheckBox()
        Me.TreeViewLeft = New System.Windows.Forms.TreeView()
        Me.rtfSummary = New System.Windows.Forms.RichTextBox()
        Me.watchListSC = New System.Windows.Forms.SplitContainer()
        Me.fpList = New FarPoint.Win.Spread.FpSpread()
        Me.fpList_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.LabelAssetCount = New System.Windows.Forms.Label()
        Me.LabelSelectedCount = New System.Windows.Forms.Label()
        Me.revertOrderBtn = New System.Windows.Forms.Button()
        Me.ButtonSelectAll = New System.Windows.Forms.Button()
        Me.PanelTopMain = New System.Windows.Forms.Panel()
        Me.cbFilterAssets = New System.Windows.Forms.CheckBox()
        Me.pnlSelectionInfo = New System.Windows.Forms.Panel()
        Me.LastMceTestControl1 = New LastMceTestControl()
        Me.LastEmaxTestControl1 = New LastEmaxTestControl()
        Me.pnlTestSetup = New System.Windows.Forms.Panel()
        Me.pnlNameplate = New System.Windows.Forms.Panel()
        Me.PanelOrder.SuspendLayout()
        CType(Me.containerSC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.containerSC.Panel1.SuspendLayout()
        Me.containerSC.Panel2.SuspendLayout()
        Me.containerSC.SuspendLayout()
        CType(Me.leftPanelSC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.leftPanelSC.Panel1.SuspendLayout()
        Me.leftPanelSC.Panel2.SuspendLayout()
        Me.leftPanelSC.SuspendLayout()
        CType(Me.topLeftSC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.topLeftSC.Panel1.SuspendLayout()
        Me.topLeftSC.Panel2.SuspendLayout()
        Me.topLeftSC.SuspendLayout()
        Me.PanelLeftTop.SuspendLayout()
        CType(Me.watchListSC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.watchListSC.Panel1.SuspendLayout()
        Me.watchListSC.Panel2.SuspendLayout()
        Me.watchListSC.SuspendLayout()
        CType(Me.fpList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpList_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelTopMain.SuspendLayout()
        Me.pnlSelectionInfo.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        resources.ApplyResources(Me.ImageList1, "ImageList1")
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'ToolTip1
        '
        Me.ToolTip1.AutomaticDelay = 0
        Me.ToolTip1.AutoPopDelay = 0
        Me.ToolTip1.InitialDelay = 0
        Me.ToolTip1.ReshowDelay = 0
        '
        'PanelOrder
        '
        Me.PanelOrder.BackColor = System.Drawing.SystemColors.Control
        Me.PanelOrder.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelOrder.Controls.Add(Me.lblCurrentOrder)
        Me.PanelOrder.Controls.Add(Me.Label1)
        resources.ApplyResources(Me.PanelOrder, "PanelOrder")
        Me.PanelOrder.Name = "PanelOrder"
        Me.ToolTip1.SetToolTip(Me.PanelOrder, resources.GetString("PanelOrder.ToolTip"))
        '
        'lblCurrentOrder
        '
        resources.ApplyResources(Me.lblCurrentOrder, "lblCurrentOrder")
        Me.lblCurrentOrder.Name = "lblCurrentOrder"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'containerSC
        '
        resources.ApplyResources(Me.containerSC, "containerSC")
        Me.containerSC.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.containerSC.Name = "containerSC"
        '
        'containerSC.Panel1
        '
        Me.containerSC.Panel1.Controls.Add(Me.leftPanelSC)
        '
        'containerSC.Panel2
        '
        Me.containerSC.Panel2.Controls.Add(Me.watchListSC)
        Me.containerSC.Panel2.Controls.Add(Me.PanelTopMain)
        '
        'leftPanelSC
        '
        resources.ApplyResources(Me.leftPanelSC, "leftPanelSC")
        Me.leftPanelSC.Name = "leftPanelSC"
        '
        'leftPanelSC.Panel1
        '
        Me.leftPanelSC.Panel1.Controls.Add(Me.topLeftSC)
        '
        'leftPanelSC.Panel2
        '
        Me.leftPanelSC.Panel2.Controls.Add(Me.rtfSummary)
        '
        'topLeftSC
        '
        resources.ApplyResources(Me.topLeftSC, "topLeftSC")
        Me.topLeftSC.Name = "topLeftSC"
        '
        'topLeftSC.Panel1
        '
        Me.topLeftSC.Panel1.Controls.Add(Me.PanelLeftTop)
        '
        'topLeftSC.Panel2
        '
        Me.topLeftSC.Panel2.Controls.Add(Me.TreeViewLeft)
        '
        'PanelLeftTop
        '
        Me.PanelLeftTop.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelLeftTop.Controls.Add(Me.cbFilterWL)
        resources.ApplyResources(Me.PanelLeftTop, "PanelLeftTop")
        Me.PanelLeftTop.Name = "PanelLeftTop"
        '
        'cbFilterWL
        '
        resources.ApplyResources(Me.cbFilterWL, "cbFilterWL")
        Me.cbFilterWL.Name = "cbFilterWL"
        Me.cbFilterWL.UseVisualStyleBackColor = True
        '
        'TreeViewLeft
        '
        Me.TreeViewLeft.AllowDrop = True
        resources.ApplyResources(Me.TreeViewLeft, "TreeViewLeft")
        Me.TreeViewLeft.ImageList = Me.ImageList1
        Me.TreeViewLeft.ItemHeight = 14
        Me.TreeViewLeft.Name = "TreeViewLeft"
        '
        'rtfSummary
        '
        resources.ApplyResources(Me.rtfSummary, "rtfSummary")
        Me.rtfSummary.Name = "rtfSummary"
        Me.rtfSummary.ReadOnly = True
        '
        'watchListSC
        '
        resources.ApplyResources(Me.watchListSC, "watchListSC")
        Me.watchListSC.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.watchListSC.Name = "watchListSC"
        '
        'watchListSC.Panel1
        '
        Me.watchListSC.Panel1.Controls.Add(Me.fpList)
        '
        'watchListSC.Panel2
        '
        Me.watchListSC.Panel2.Controls.Add(Me.LabelAssetCount)
        Me.watchListSC.Panel2.Controls.Add(Me.LabelSelectedCount)
        Me.watchListSC.Panel2.Controls.Add(Me.revertOrderBtn)
        Me.watchListSC.Panel2.Controls.Add(Me.ButtonSelectAll)
        '
        'fpList
        '
        resources.ApplyResources(Me.fpList, "fpList")
        Me.fpList.AllowDrop = True
        Me.fpList.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.fpList.ButtonDrawMode = CType(4, FarPoint.Win.Spread.ButtonDrawModes)
        Me.fpList.HorizontalScrollBarHeight = 15
        Me.fpList.HorizontalScrollBarPolicy = CType(0, FarPoint.Win.Spread.ScrollBarPolicy)
        Me.fpList.Name = "fpList"
        Me.fpList.SelectionBlockOptions = CType(2, FarPoint.Win.Spread.SelectionBlockOptions)
        Me.fpList.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.fpList_Sheet1})
        Me.fpList.TextTipPolicy = CType(1, FarPoint.Win.Spread.TextTipPolicy)
        Me.fpList.VerticalScrollBarPolicy = CType(0, FarPoint.Win.Spread.ScrollBarPolicy)
        '
        'fpList_Sheet1
        '
        Me.fpList_Sheet1.Reset()
        Me.fpList_Sheet1.SheetName = "Sheet1"
        ' Formulas and custom names must be loaded with R1C1 reference style
        Me.fpList_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.fpList_Sheet1.ColumnCount = 0
        Me.fpList_Sheet1.RowCount = 0
        Me.fpList_Sheet1.ActiveColumnIndex = -1
        Me.fpList_Sheet1.ActiveRowIndex = -1
        Me.fpList_Sheet1.ActiveSkin = New FarPoint.Win.Spread.SheetSkin("WatchList1", System.Drawing.Color.White, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.LightGray, FarPoint.Win.Spread.GridLines.None, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.WhiteSmoke, System.Drawing.Color.Empty, False, False, False, False, False, True, False, True, Nothing, Nothing, Nothing, Nothing, Nothing)
        Me.fpList_Sheet1.ColumnFooter.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.[Auto]
        Me.fpList_Sheet1.ColumnFooter.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.fpList_Sheet1.ColumnFooter.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.[Auto]
        Me.fpList_Sheet1.ColumnFooterSheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.fpList_Sheet1.ColumnHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.[Auto]
        Me.fpList_Sheet1.ColumnHeader.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.fpList_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.fpList_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.fpList_Sheet1.ColumnHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.[Auto]
        Me.fpList_Sheet1.ColumnHeader.Rows.Get(0).Height = 15.0!
        Me.fpList_Sheet1.DataAutoCellTypes = False
        Me.fpList_Sheet1.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.fpList_Sheet1.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.fpList_Sheet1.DefaultStyle.Parent = "DataAreaDefault"
        Me.fpList_Sheet1.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.fpList_Sheet1.FilterBar.DefaultStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(211, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(233, Byte), Integer))
        Me.fpList_Sheet1.FilterBar.DefaultStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fpList_Sheet1.FilterBar.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.fpList_Sheet1.FilterBar.DefaultStyle.Parent = "FilterBarEnhanced"
        Me.fpList_Sheet1.FilterBar.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.fpList_Sheet1.FilterBarHeaderStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.fpList_Sheet1.FilterBarHeaderStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fpList_Sheet1.FilterBarHeaderStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.fpList_Sheet1.FilterBarHeaderStyle.Parent = "RowHeaderEnhanced"
        Me.fpList_Sheet1.FilterBarHeaderStyle.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.fpList_Sheet1.OperationMode = FarPoint.Win.Spread.OperationMode.ExtendedSelect
        Me.fpList_Sheet1.RowHeader.Columns.Default.Resizable = False
        Me.fpList_Sheet1.RowHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.[Auto]
        Me.fpList_Sheet1.RowHeader.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fpList_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.fpList_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.fpList_Sheet1.RowHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.[Auto]
        Me.fpList_Sheet1.Rows.Default.Height = 18.0!
        Me.fpList_Sheet1.SelectionPolicy = FarPoint.Win.Spread.Model.SelectionPolicy.MultiRange
        Me.fpList_Sheet1.SelectionUnit = CType(1, FarPoint.Win.Spread.Model.SelectionUnit)
        Me.fpList_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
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
        'revertOrderBtn
        '
        Me.revertOrderBtn.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.revertOrderBtn, "revertOrderBtn")
        Me.revertOrderBtn.Name = "revertOrderBtn"
        Me.revertOrderBtn.UseVisualStyleBackColor = False
        '
        'ButtonSelectAll
        '
        Me.ButtonSelectAll.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.ButtonSelectAll, "ButtonSelectAll")
        Me.ButtonSelectAll.Name = "ButtonSelectAll"
        Me.ButtonSelectAll.UseVisualStyleBackColor = False
        '
        'PanelTopMain
        '
        Me.PanelTopMain.BackColor = System.Drawing.SystemColors.Control
        Me.PanelTopMain.Controls.Add(Me.cbFilterAssets)
        Me.PanelTopMain.Controls.Add(Me.PanelOrder)
        resources.ApplyResources(Me.PanelTopMain, "PanelTopMain")
        Me.PanelTopMain.Name = "PanelTopMain"
        '
        'cbFilterAssets
        '
        resources.ApplyResources(Me.cbFilterAssets, "cbFilterAssets")
        Me.cbFilterAssets.Name = "cbFilterAssets"
        Me.cbFilterAssets.UseVisualStyleBackColor = True
        '
        'pnlSelectionInfo
        '
        resources.ApplyResources(Me.pnlSelectionInfo, "pnlSelectionInfo")
        Me.pnlSelectionInfo.BackColor = System.Drawing.SystemColors.Control
        Me.pnlSelectionInfo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlSelectionInfo.Controls.Add(Me.LastMceTestControl1)
        Me.pnlSelectionInfo.Controls.Add(Me.LastEmaxTestControl1)
        Me.pnlSelectionInfo.Controls.Add(Me.pnlTestSetup)
        Me.pnlSelectionInfo.Controls.Add(Me.pnlNameplate)
        Me.pnlSelectionInfo.Name = "pnlSelectionInfo"
        '
        'LastMceTestControl1
        '
        resources.ApplyResources(Me.LastMceTestControl1, "LastMceTestControl1")
        Me.LastMceTestControl1.Name = "LastMceTestControl1"
        Me.LastMceTestControl1.References = Nothing
        Me.LastMceTestControl1.SelectedAsset = Nothing
        Me.LastMceTestControl1.SeverityColor = System.Drawing.Color.Empty
        Me.LastMceTestControl1.SeverityName = Nothing
        Me.LastMceTestControl1.SeverityRank = 0
        '
        'LastEmaxTestControl1
        '
        resources.ApplyResources(Me.LastEmaxTestControl1, "LastEmaxTestControl1")
        Me.LastEmaxTestControl1.Name = "LastEmaxTestControl1"
        Me.LastEmaxTestControl1.References = Nothing
        Me.LastEmaxTestControl1.SelectedAsset = Nothing
        Me.LastEmaxTestControl1.SeverityColor = System.Drawing.Color.Empty
        Me.LastEmaxTestControl1.SeverityName = Nothing
        Me.LastEmaxTestControl1.SeverityRank = 0
        '
        'pnlTestSetup
        '
        Me.pnlTestSetup.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.pnlTestSetup, "pnlTestSetup")
        Me.pnlTestSetup.Name = "pnlTestSetup"
        '
        'pnlNameplate
        '
        Me.pnlNameplate.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.pnlNameplate, "pnlNameplate")
        Me.pnlNameplate.Name = "pnlNameplate"
        '
        'FormWatchListLocal
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.pnlSelectionInfo)
        Me.Controls.Add(Me.containerSC)
        Me.Name = "FormWatchListLocal"
        Me.PanelOrder.ResumeLayout(False)
        Me.containerSC.Panel1.ResumeLayout(False)
        Me.containerSC.Panel2.ResumeLayout(False)
        CType(Me.containerSC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.containerSC.ResumeLayout(False)
        Me.leftPanelSC.Panel1.ResumeLayout(False)
        Me.leftPanelSC.Panel2.ResumeLayout(False)
        CType(Me.leftPanelSC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.leftPanelSC.ResumeLayout(False)
        Me.topLeftSC.Panel1.ResumeLayout(False)
        Me.topLeftSC.Panel2.ResumeLayout(False)
        CType(Me.topLeftSC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.topLeftSC.ResumeLayout(False)
        Me.PanelLeftTop.ResumeLayout(False)
        Me.PanelLeftTop.PerformLayout()
        Me.watchListSC.Panel1.ResumeLayout(False)
        Me.watchListSC.Panel2.ResumeLayout(False)
        CType(Me.watchListSC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.watchListSC.ResumeLayout(False)
        CType(Me.fpList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpList_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelTopMain.ResumeLayout(False)
        Me.PanelTopMain.PerformLayout()
        Me.pnlSelectionInfo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Public WriteOnly Property setLocation() As String
        Set(value As String)
            _assemblyLocation = value
        End Set
    End Property

    Private Sub closeMenu_Click(sender As Object, e As EventArgs)
        Close()
    End Sub

    Private Sub WatchListPreColumnSort(sender As Object, e As FarPoint.Win.Spread.AutoSortingColumnEventArgs) Handles fpList.AutoSortingColumn
        For Each col As FarPoint.Win.Spread.Column In fpList.ActiveSheet.Columns
            col.SortIndicator = FarPoint.Win.Spread.Model.SortIndicator.None
            col.ShowSortIndicator = False
        Next
    End Sub


    Friend WithEvents revertOrderBtn As Button
    Friend WithEvents pnlSelectionInfo As Panel
    Friend WithEvents LastMceTestControl1 As LastMceTestControl
    Friend WithEvents LastEmaxTestControl1 As LastEmaxTestControl
    Friend WithEvents pnlTestSetup As Panel
    Friend WithEvents pnlNameplate As Panel
    Friend WithEvents ImageList1 As ImageList
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents containerSC As SplitContainer
    Friend WithEvents leftPanelSC As SplitContainer
    Friend WithEvents topLeftSC As SplitContainer
    Friend WithEvents PanelLeftTop As Panel
    Friend WithEvents cbFilterWL As CheckBox
    Friend WithEvents TreeViewLeft As TreeView
    Friend WithEvents rtfSummary As RichTextBox
    Friend WithEvents fpList As FarPoint.Win.Spread.FpSpread
    Friend WithEvents fpList_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents LabelAssetCount As Label
    Friend WithEvents LabelSelectedCount As Label
    Friend WithEvents ButtonSelectAll As Button
    Friend WithEvents PanelTopMain As Panel
    Friend WithEvents cbFilterAssets As CheckBox
    Friend WithEvents PanelOrder As Panel
    Friend WithEvents lblCurrentOrder As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents watchListSC As SplitContainer
End Class
End Namespace
