Namespace belmemex.assetmanager
Partial Class FormSiteNavigator
    Inherits Global.belmemex.util.BelmemexForm

    Friend WithEvents TreeViewSegment As TreeView
    Friend WithEvents ContextMenu1 As ContextMenu
    Friend WithEvents MenuItem1 As MenuItem
    Friend WithEvents MenuItem2 As MenuItem
    Friend WithEvents MenuItem3 As MenuItem
    Friend WithEvents PanelTopToolBar As Panel
    Friend WithEvents TextLocationBar As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents PanelFpsControls As Panel
    Friend WithEvents PanelfpsButtons As Panel
    Friend WithEvents PanelStatus As Panel
    Friend WithEvents LabelFolderCount As Label
    Friend WithEvents LabelAssetCount As Label
    Friend WithEvents LabelSelectedCount As Label
    Friend WithEvents PanelSelectAndDragButtons As Panel
    Friend WithEvents ButtonDragSelectedItems As Button
    Friend WithEvents ButtonSelectAll As Button
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents siteNavMenuStrip As MenuStrip
    Friend WithEvents ViewToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SitesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents FoldersToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AssetsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EditToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SelectAllToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents contextMenuSite As ContextMenu
    Friend WithEvents menuItemAddFolder As MenuItem
    Friend WithEvents ContextMenu2 As ContextMenu
    Friend WithEvents fpsSegmentsAndAssets As FarPoint.Win.Spread.FpSpread
    Friend WithEvents fpsSegmentsAndAssets_Sheet1 As FarPoint.Win.Spread.SheetView

    Friend WithEvents pnlSelectionInfo As Panel

    Friend WithEvents azureBusPanel As Panel

    Friend WithEvents pnlNameplate As Panel

    Friend WithEvents pnlTestSetup As Panel
End Class
End Namespace
