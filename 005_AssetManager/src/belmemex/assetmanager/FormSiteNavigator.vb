' Holds the state of a navigator form: spreadsheet column indexes, sort settings, the current
' site, segment and asset identifiers, timers, datasets and panels. The constructor passes the
' references to the base form, stores their location, then builds the controls. Dispose releases
' the designer component container before calling the base class.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports BelteDor.BelmemexBusinessLogic
Imports ZenroLin
Imports Util
Imports C1.Win.C1Chart
Imports System.Drawing.Drawing2D.GraphicsPath

Namespace belmemex.assetmanager
Partial Public Class FormSiteNavigator
    Inherits Global.belmemex.util.BelmemexForm


#Region "Declarations"
    Private _dsSelectedAssetLastTestDS As System.Data.DataSet
    Private _previewPane As PreviewPane
    Private WithEvents _timerCheckTaskCompleted As Timer
    Private WithEvents _timerWaitingForTaskTimeout As Timer
    Private _finishedTask As Boolean
    Private _highLightListViewColor As Boolean
    Private selectedSite As String
    ''' <summary>
    ''' Starts at -1, a value no column index of zero or more can have.
    ''' </summary>
    Dim columnSorted As Short = -1
    Dim lastSelectedItems() As Short
    ''' <summary>
    ''' Set by a field initializer, so it is filled after the base constructor runs and before the
    ''' rest of New.
    ''' </summary>
    Dim _assetInterface As AssetInterface = AssetInterface.GetInstance()
    Dim _util As New Util

    Dim _assemblyLocation As String
    Private _ssAssetList As FarPoint.Win.Spread.SheetView
    Private _colItemID As Short
    Private _colTag As Short
    Private _colItemImage As Short
    Private _colDriveImage As Short
    Private _colItemType As Short
    Private _colConditionCaption As Short
    Private _colItemImageIndex As Short
    Private _colAssetType As Short
    Private _colAssetLocation As Short
    Private _colAssetName As Short
    Private _listTooltipCurrentRow As Short
    Private _listTooltipMouseMoveRow As Short
    ''' <summary>
    ''' Starts at -1 like columnSorted, so it can never match a real column until a column number is
    ''' assigned to it.
    ''' </summary>
    Private _colLastSortedColumn As Short = -1
    Private _currentSiteCode As String
    Private _currentSiteName As String
    Private _currentSegmentUUID As String
    Private _currentSegmentName As String
    Private _currentAssetOrgSite As String
    Private _currentAssetUUID As String
    Private _currentAssetName As String
    ''' <summary>
    ''' Both sort directions start as Ascending and are kept apart, so the image column has its own
    ''' direction.
    ''' </summary>
    Private _lastSortedDirection As FarPoint.Win.Spread.Model.SortIndicator = FarPoint.Win.Spread.Model.SortIndicator.Ascending
    Private _lastSortedDirectionItemImage As FarPoint.Win.Spread.Model.SortIndicator = FarPoint.Win.Spread.Model.SortIndicator.Ascending
    Private _activeTag As TagDataTreeList
    Private _currentItemType As TagDataTreeList.itemTypes
    ''' <summary>
    ''' Both rights default to False, and _updateOtherForms defaults to True, until they are set
    ''' elsewhere.
    ''' </summary>
    Private _addAssetRight As Boolean = False
    Private _layoutRight As Boolean = False
    Private _updateOtherForms As Boolean = True
    Private _showSites As Boolean
    Private _showTree As Boolean
    Private _showList As Boolean
    Private _dsAssetsOnSegment As DataSet
    Private PLAssetsOnSegment As Object
    Private _dsSegmentAndAssetList As DataSet
    ''' <summary>
    ''' These datasets and panels are created with the form, so they are not Nothing unless a caller
    ''' replaces them.
    ''' </summary>
    Private _dsMultiSelect As New DataSet
    Private _dsUpdateUIMultiselect As New DataSet
    Private _nameplatePanel As New Panel
    Friend WithEvents LastMceTestControl1 As LastMceTestControl
    Friend WithEvents LastEmaxTestControl1 As LastEmaxTestControl
    Friend WithEvents menuItemAddSegment As System.Windows.Forms.MenuItem
    Friend WithEvents azureToolTip As System.Windows.Forms.ToolTip
    Private _testSetupPanel As New Panel
    Friend WithEvents pnlEAMCapture As System.Windows.Forms.Panel
    Friend WithEvents lblEAMStatus As System.Windows.Forms.Label
    Friend WithEvents progressBarEAMCapture As System.Windows.Forms.ProgressBar
    Private _formInitialized As Boolean = False
    Public formAwaiting As formAwaitingTask

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Private lastColumnSortedIndex As Integer
    Private lastColumnSortedAscending As Boolean

    Friend WithEvents PanelTop As System.Windows.Forms.Panel
    Friend WithEvents PanelButtons As System.Windows.Forms.Panel
    Friend WithEvents PanelTypes As System.Windows.Forms.Panel
    Friend WithEvents PanelNavigation As System.Windows.Forms.Panel
    Friend WithEvents PanelSites As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents PanelTree As System.Windows.Forms.Panel
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents ImageListTree As System.Windows.Forms.ImageList
    Friend WithEvents TreeViewRS As System.Windows.Forms.TreeView

    Public BUS_GUID_UUID As String = ""

    ''' <summary>
    ''' Write-only, and it overwrites the location the constructor took from the references.
    ''' </summary>
    WriteOnly Property setAssemblyLocationRef() As String
        Set(ByVal Value As String)
            _assemblyLocation = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the same DataSet instance the field holds, not a copy. The setter replaces that
    ''' instance and does not check for Nothing.
    ''' </summary>
    Property DsUpdateUIMultiselect As DataSet
        Get
            Return _dsUpdateUIMultiselect
        End Get
        Set
            _dsUpdateUIMultiselect = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' The location is stored before InitializeComponent, so it is already set while the controls
    ''' are being built.
    ''' </summary>
    Public Sub New(ByRef references As ReferenceObjects)
        MyBase.New(references, True)
        _assemblyLocation = references.Location
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The component container is disposed only when disposing is True, meaning an explicit Dispose
    ''' call. The base Dispose runs in both cases, after the container.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
End Namespace
