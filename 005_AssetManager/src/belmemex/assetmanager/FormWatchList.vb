' Declares the state and controls of a watch-list form: a tree view, a FarPoint Spread grid
' (fpList), a summary text box and buttons for lists, items and ordering. The constructor builds
' the designer controls, then the menu, then the event handlers, and sets the grid cursor last.
' The fields hold the selected watch list's summary values, DataSets, grid column indexes, sort
' state and change flags that the form's members share.
Imports System.ComponentModel
Imports AssetManager.UserInterface
Imports FarPoint.Win.Spread
Imports FarPoint.Win
Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormWatchList
    Inherits Global.belmemex.util.BelmemexForm

    Private _assemblyLocation As String

    ''' <summary>
    ''' VB runs field initializers after MyBase.New and before InitializeComponent, so this instance
    ''' is fetched once, at that point in construction.
    ''' </summary>
    Private _assetInterface As AssetInterface = AssetInterface.GetInstance()

    Private _sheetView As SheetView

    ''' <summary>
    ''' Translated once when the form is created, so a later language change does not update these
    ''' two captions on an open form.
    ''' </summary>
    Private NOT_AVAILABLE As String = MultiLang.Translate("Not Available")
    Private NOT_ASSIGNED As String = MultiLang.Translate("Un-Assigned")

    Private BELMEMEX_SITE_CODE As String = "000003F0066FD34F"

    Private _isFPlistChanging As Boolean
    Private _isFormLoaded As Boolean = True
    Private _createWLRight As Boolean = False
    Private _isWLSummaryDefChanged As Boolean
    Private _isWLItemsChanged As Boolean

    Private _isPassed As Boolean = False
    Private _selectedWLItemsAdded As Boolean = False

    Private _wlName As String
    Private _wlID As String
    Private _wlCreatorName As String
    Private _wlCreatorAgentUUID As String
    Private _wlDateCreated As String
    Private _wlIsShared As Boolean
    Private _wlDescription As String
    Private _wlSiteName As String
    Private _wlSiteCode As String
    Private _wlItemCount As String = "0"
    ''' <summary>
    ''' Each of these three nodes is created up front, so they are never Nothing, even before any
    ''' list is loaded.
    ''' </summary>
    Private _myListTreeNode As New TreeNode
    Private _firstWLNode As New TreeNode
    Private _newlyAddedWLNode As New TreeNode
    Private _newWatchListName As String
    Private _sitesDS As DataSet
    Private _plSitesList As DataSet
    Private _agentOnSiteDS As DataSet

    ''' <summary>
    ''' These DataSets start empty rather than Nothing, so code that reads them before a load finds
    ''' zero tables. _sitesDS, _plSitesList, _agentOnSiteDS and _selectedWatchListLayoutDataDS stay
    ''' Nothing until they are assigned.
    ''' </summary>
    Private _watchListTemplateDS As DataSet = New DataSet
    Private _watchListsListDS As DataSet = New DataSet
    Private _selectedWatchListDS As DataSet = New DataSet
    Private _plWatchlistFillObj As Object

    Private _selectedWatchlistItemsDS As DataSet = New DataSet

    Private _selectedWatchListLayoutDataDS As DataSet

    Private _selectedWLTreeViewTag As WatchListTreeViewTag
    Private _selectedWatchListAssetTag As TagDataTreeList
    Private _orderseq As Int32 = 1

    Private _lastSelectedItems As ArrayList

    ''' <summary>
    ''' Grid column indexes are Shorts that default to 0. Until one is assigned, it refers to the
    ''' first column.
    ''' </summary>
    Private _colHealthCaption As Short
    Private _colTag As Short
    Private _colAssetLocation As Short
    Private _colHealthImage As Short
    Private _colHealthImageIndex As Short
    Private _colOrderSeq As Short
    Private _colMCEDate As Short
    Private _colEMAXDate As Short
    Private _colHealthChangeDate As Short


    Private _colLastSortedColumn As Short
    ''' <summary>
    ''' With nothing set, the sort state points at column 0 with an ascending indicator.
    ''' </summary>
    Private _lastSortedDirection As FarPoint.Win.Spread.Model.SortIndicator = FarPoint.Win.Spread.Model.SortIndicator.Ascending
    Private _lastColumnSortedIndex As Int32 = 0
    Private _lastColumnSortedAscending As Boolean = False


    ''' <summary>
    ''' Row and node tracked while the mouse moves over the list, used to tell when the tooltip
    ''' target has changed.
    ''' </summary>
    Private _listTooltipMouseMoveRow As Short
    Private _listTooltipCurrentRow As Short
    Private _listTooltipCurrentNode As TreeNode

    Private _menuSaveData As ToolStripMenuItem
    Private _menuRefresh As ToolStripMenuItem
    Private _menuAddList As ToolStripMenuItem
    Private _menuEditList As ToolStripMenuItem
    Private _menuCopyList As ToolStripMenuItem
    Private _menuRemoveList As ToolStripMenuItem
    Private _menuAddListItem As ToolStripMenuItem
    Private _menuRemoveListItem As ToolStripMenuItem
    ''' <summary>
    ''' The menu strip exists from construction. The item fields above stay Nothing until initMenu
    ''' fills them.
    ''' </summary>
    Private _menuBar As New MenuStrip

    Private _tmpName As String
    Private _tmpCreatorName As String
    Private _tmpDateCreated As String
    Private _tmpIsShared As Boolean
    Private _tmpDescription As String
    Private _tmpSiteName As String
    Private _tmpSiteCode As String
    Private _assetOrgSiteVal As String = ""
    Private _assetNameVal As String = ""

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The references object is passed by reference straight to the base form, along with True.
    ''' </summary>
    Public Sub New(ByRef references As ReferenceObjects)

        ' This call is required by the Windows Form Designer.
        MyBase.New(references, True)
        InitializeComponent()
        ' The menu is built before InitAddHandlers runs, so the handler setup comes after both the
        ' designer controls and the menu items exist.
        initMenu()
        InitAddHandlers()

        ' Set after the handlers are added. It makes the grid's normal area show the standard
        ' arrow.
        fpList.SetCursor(CursorType.Normal, Cursors.Arrow)

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The component container is only released on an explicit Dispose. It can be Nothing when
        ' the designer created no components, hence the check.
        If disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        ' The base form is always disposed, whatever the value of disposing.
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents PanelTopMain As System.Windows.Forms.Panel
    Friend WithEvents PanelLeftTop As System.Windows.Forms.Panel
    Friend WithEvents btnAddList As System.Windows.Forms.Button
    Friend WithEvents btnRemoveList As System.Windows.Forms.Button
    Friend WithEvents rtfSummary As System.Windows.Forms.RichTextBox
    Friend WithEvents fpList As FarPoint.Win.Spread.FpSpread
    Friend WithEvents fpList_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents PanelfpsButtons As System.Windows.Forms.Panel
    Friend WithEvents LabelAssetCount As System.Windows.Forms.Label
    Friend WithEvents LabelSelectedCount As System.Windows.Forms.Label
    Friend WithEvents ButtonSelectAll As System.Windows.Forms.Button
    Friend WithEvents TreeViewLeft As System.Windows.Forms.TreeView
    Friend WithEvents btnUpdateList As System.Windows.Forms.Button
    Friend WithEvents btnRemoveItem As System.Windows.Forms.Button
    Friend WithEvents btnAddItem As System.Windows.Forms.Button
    Friend WithEvents lblCurrentOrder As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnItemDown As System.Windows.Forms.Button
    Friend WithEvents btnItemUp As System.Windows.Forms.Button
    Friend WithEvents txtOrder As System.Windows.Forms.TextBox
    Friend WithEvents btnAcceptOrderChange As System.Windows.Forms.Button
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents PanelOrder As System.Windows.Forms.Panel
    Friend WithEvents revertOrderBtn As System.Windows.Forms.Button
End Class
End Namespace
