' Window that shows one asset's test history. The constructor stores the ReferenceObjects, the
' selection that identifies the asset, and the asset's database site, id and type, then builds the
' designer controls; it loads no data. Calling start afterwards fetches the charting component,
' sets _comboSelection to "1" and calls startLoading. setActiveSelection copies a chosen test's
' section, class and test fields, together with the asset identifiers and health fields the form
' holds, onto the shared activeSelection.testHistory object, and keeps local copies. The UI, Pdo,
' Alert Alarm and location accessors all read through the stored ReferenceObjects, so the
' constructor sets that object before anything else.
Imports System.ComponentModel
Imports AssetHealth
Imports ZenroLinVB
Imports ZenroLin.Simplified
Imports BelteDor
Imports ZenroLin

Namespace belmemex.assetmanager

Partial Public Class TestHistoryForm
    Inherits System.Windows.Forms.Form
    Implements IFormStackable

    'this is a reference to the charting object
    Private _assetName As String
    Private _tabPageLeft As TabPage
    Private _leftTabControl As TabControl
    Private _rightTabControl As TabControl
    ''' <summary>
    ''' Holds test attributes of the shape that setActiveSelection takes.
    ''' </summary>
    Private _rightTabAttribs As belmemexTechSummaryAttribs
    ''' <summary>
    ''' Created with the form, so it exists before the constructor body runs.
    ''' </summary>
    Private _util As New Util
    Private _assetInterface As AssetInterface
    Private _testLocName, _gmtDateTime As String
    Private _comboSelection As String
    Private _lcAALocalAs As String
    ''' <summary>
    ''' These three fields are published by setActiveSelection as as_db_site, as_db_id and
    ''' as_type_code.
    ''' </summary>
    Private _asDBSite, _asDBID, _asTypeCode As String
    Private _lcAATmpID, _belmemexASTypeID As String
    Private _belmemexTechSummaryListDS, _overRangeDS, _exceptionListDS, _mlocTextListDS As DataSet
    Private _AAsettingsByAssetDS, _globalAASettingsDS As DataSet
    Private _assetDS As DataSet
    Private _isBaselineCalculated As Boolean
    Private _firstNumTestsRunOnce As Boolean
    Private _baselineRight As Boolean
    Private _deleteTestRight As Boolean
    Private _setCCRight As Boolean
    Private _mouseSelect As Boolean
    ''' <summary>
    ''' Stays Nothing until something assigns an array.
    ''' </summary>
    Private _viewedTests() As Integer
    Private _maxSpreadRows As Integer = 31
    Private _maxSpreadCols As Integer = 7
    Private _setSpreadCount As Integer
    ''' <summary>
    ''' An Integer rather than a Boolean, starting at 0.
    ''' </summary>
    Private _isBaseline As Integer = 0
    Private _showAllTestsLastToggleButtonRef As ToolStripMenuItem
    Private _notAssignedMenu As ToolStripMenuItem
    Private _goodMenu As ToolStripMenuItem
    Private _observeMenu As ToolStripMenuItem
    Private _cautionMenu As ToolStripMenuItem
    Private _severeMenu As ToolStripMenuItem
    Private _checkedPlainButtonAsset As ToolStripMenuItem
    Private _checkedPlainButtonGlobal As ToolStripMenuItem
    Private _checkedPlainButtonModel As ToolStripMenuItem
    Private _rawDataButton As ToolStripMenuItem
    Private _menuBar As New MenuStrip
    Friend _FpSpread1 As FarPoint.Win.Spread.FpSpread
    Friend _FpSpread1_Sheet1 As FarPoint.Win.Spread.SheetView
    Private _belmemexASSectIDLocalCopy As String
    Private _belmemexASSectNameLocalCopy As String
    Private _belmemexClassNameLocalCopy As String
    Private _belmemexHealthNameLocalCopy As String
    Private _testNameLocalCopy As String
    Private _testTypeIDLocalCopy As String
    Private _assetOrgSiteLocalCopy As String
    Private _techTypeIDLocalCopy As String
    Private _lcColorCodeLocalCopy As String
    ''' <summary>
    ''' This level is held as an Integer, while the other local copies are strings.
    ''' </summary>
    Private _lcHealthLevelIDLocalCopy As Integer
    Private SearchedDataSet As DataSet
    Private reportButton As ToolStripMenuItem
    Private cropByColumns As Boolean
    ''' <summary>
    ''' Starts True, unlike most flags here, which start False.
    ''' </summary>
    Private skipOneLoad As Boolean = True
    Private _memberColLength As Integer
    Private firstNumberOfTestsShowing As Integer
    Private isModelAsset As Boolean = False
    ''' <summary>
    ''' Public, so code that creates the form can set it; it defaults to False.
    ''' </summary>
    Public isLoadedByAssetSummary As Boolean = False
    Public asset_location As String
    Private openFormData, parentClass As Object
    Private assetGlobalLastToggleButtonRef As ToolStripMenuItem

    Friend WithEvents btnEMAX As System.Windows.Forms.Button
    Friend WithEvents btnMCE As System.Windows.Forms.Button
    Friend WithEvents ComboBoxTestLocation As System.Windows.Forms.ComboBox
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Private WithEvents TestLocationMenu As System.Windows.Forms.ToolStripMenuItem

    Private refs As ReferenceObjects
    Private selection As ZenroLin.SelectionIdentifier

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents numberOfTestsLabel As System.Windows.Forms.Label
    Friend WithEvents numberOfTestsNumLabel As System.Windows.Forms.Label
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu

    'The form name is shared so that everyone can use it without instantiating this form
    Friend Shared formname As String = "formtesthistory"

    ''' <summary>
    ''' This returns Object, so members such as activeSelection are bound at run time. A misspelt
    ''' member fails only when that line is reached.
    ''' </summary>
    Private ReadOnly Property _ui As Object
        Get
            ' Goes through refs on every call. This works from the constructor onward, because the
            ' constructor stores refs first.
            Return refs.UI
        End Get
    End Property

    Private ReadOnly Property _pdo As Object
        Get
            ' Also returns Object, so any member used on it is bound at run time.
            Return refs.Pdo
        End Get
    End Property

    ''' <summary>
    ''' The component is looked up by name on every access rather than cached.
    ''' </summary>
    Private ReadOnly Property _aa As Object
        Get
            Return refs.GetComponentRef("Alert Alarm")
        End Get
    End Property

    Private ReadOnly Property _assemblyLocation As String
        Get
            Return refs.Location
        End Get
    End Property

    ''' <summary>
    ''' This reads the selection passed to the constructor on each call, and throws if that
    ''' selection was Nothing.
    ''' </summary>
    Public ReadOnly Property AssetUUID As String
        Get
            ' ToString turns the UUID value into text for callers and for setActiveSelection.
            Return selection.AssetUUID.ToString()
        End Get
    End Property

    Public ReadOnly Property AssetOrgSite As String
        Get
            ' Returns the site from the selection unchanged. Like AssetUUID, it fails if the
            ' selection is Nothing.
            Return selection.AssetOrgSite
        End Get
    End Property

    ''' <summary>
    ''' Publishes the chosen test to the selection shared with the rest of the application, then
    ''' keeps local copies for this form. The tech type copy is taken from _comboSelection, so that
    ''' value must be set before this runs.
    ''' </summary>
    Private Sub setActiveSelection(rightTabAttribs As belmemexTechSummaryAttribs)
        ' Each of these assignments reads refs.UI again, because _ui is a property, and resolves
        ' the member path late.
        _ui.activeSelection.testHistory.belmemex_as_sect_id = rightTabAttribs.belmemex_as_sect_id
        _ui.activeSelection.testHistory.belmemex_as_sect_name = rightTabAttribs.belmemex_as_sect_name
        _ui.activeSelection.testHistory.belmemex_class_name = rightTabAttribs.belmemex_class_name
        _ui.activeSelection.testHistory.test_name = rightTabAttribs.test_name
        _ui.activeSelection.testHistory.test_type_id = rightTabAttribs.test_type_id
        ' The site and UUID come from the stored selection, not from rightTabAttribs.
        _ui.activeSelection.testHistory.asset_org_site = AssetOrgSite
        _ui.activeSelection.testHistory.asset_UUID = AssetUUID
        _ui.activeSelection.testHistory.as_db_site = _asDBSite
        _ui.activeSelection.testHistory.as_db_id = _asDBID
        _ui.activeSelection.testHistory.as_type_code = _asTypeCode
        _ui.activeSelection.testHistory.asset_name = _assetName
        ' These four values come from the form's own fields, not from the argument. If they were
        ' never filled, Nothing, or 0 for the level, is published.
        _ui.activeSelection.testHistory.lc_color_code = _lcColorCodeLocalCopy
        _ui.activeSelection.testHistory.belmemex_health_name = _belmemexHealthNameLocalCopy
        _ui.activeSelection.testHistory.lc_health_level_id = _lcHealthLevelIDLocalCopy
        _ui.activeSelection.testHistory.lc_aa_tmp_id = _lcAATmpID
        _ui.activeSelection.testHistory.belmemex_as_type_id = _belmemexASTypeID
        ' The local copies are written only after every shared assignment succeeds. If one
        ' late-bound assignment throws, the local copies keep their old values.
        _belmemexASSectIDLocalCopy = rightTabAttribs.belmemex_as_sect_id
        _belmemexASSectNameLocalCopy = rightTabAttribs.belmemex_as_sect_name
        _belmemexClassNameLocalCopy = rightTabAttribs.belmemex_class_name
        _testNameLocalCopy = rightTabAttribs.test_name
        _testTypeIDLocalCopy = rightTabAttribs.test_type_id
        _assetOrgSiteLocalCopy = AssetOrgSite
        ' For example, after start this copy becomes "1".
        _techTypeIDLocalCopy = _comboSelection

    End Sub

    ''' <summary>
    ''' Asset fields are stored before InitializeComponent runs. The asset type enum is kept as its
    ''' numeric value in text; for example, an enum value of 3 is stored as "3".
    ''' </summary>
    Public Sub New(ByRef references As ReferenceObjects, container As Object, _selection As ZenroLin.SelectionIdentifier, as_db_site As String, as_db_id As String, as_type_code As Global.belmemex.util.BelmemexAssetType, assetName As String)
        ' refs and selection are stored first because the properties and accessors read them.
        refs = references
        selection = _selection
        Me.as_db_site = as_db_site
        Me.as_db_id = as_db_id
        ' CInt takes the enum's underlying number before ToString. The text form then matches the
        ' other string fields.
        Me.as_type_code = CInt(as_type_code).ToString()
        setAssetInterface = AssetInterface.GetInstance()
        _assetName = assetName
        ownerContainer = container
        InitializeComponent()
        ' Both flags start True once construction finishes, before start is first called.
        _firstNumTestsRunOnce = True
        ' Both flags are set after InitializeComponent, so designer code runs while they are still
        ' False.
        _isBaselineCalculated = True
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        ' Only the managed path disposes components. That container holds MainMenu1, ImageList1
        ' and ToolTip1, which InitializeComponent creates with Me.components.
        If disposing Then
            If components IsNot Nothing Then components.Dispose()
        End If
        ' The base Form dispose runs on both paths and releases the child controls and the window
        ' handle.
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TestHistoryForm))
        Me.numberOfTestsNumLabel = New System.Windows.Forms.Label()
        Me.btnEMAX = New System.Windows.Forms.Button()
        Me.numberOfTestsLabel = New System.Windows.Forms.Label()
        Me.btnMCE = New System.Windows.Forms.Button()
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.ComboBoxTestLocation = New System.Windows.Forms.ComboBox()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        resources.ApplyResources(Me.numberOfTestsNumLabel, "numberOfTestsNumLabel")
        Me.numberOfTestsNumLabel.Name = "numberOfTestsNumLabel"
        Me.btnEMAX.BackColor = System.Drawing.Color.LightSteelBlue
        Me.btnEMAX.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.btnEMAX.FlatAppearance.MouseDownBackColor = System.Drawing.Color.DarkGray
        Me.btnEMAX.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightGray
        resources.ApplyResources(Me.btnEMAX, "btnEMAX")
        Me.btnEMAX.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnEMAX.Name = "btnEMAX"
        Me.btnEMAX.Tag = "2"
        Me.btnEMAX.UseVisualStyleBackColor = False
        resources.ApplyResources(Me.numberOfTestsLabel, "numberOfTestsLabel")
        Me.numberOfTestsLabel.Name = "numberOfTestsLabel"
        Me.btnMCE.BackColor = System.Drawing.Color.SkyBlue
        Me.btnMCE.FlatAppearance.BorderColor = System.Drawing.Color.LightSlateGray
        Me.btnMCE.FlatAppearance.BorderSize = 2
        Me.btnMCE.FlatAppearance.MouseDownBackColor = System.Drawing.Color.DarkGray
        Me.btnMCE.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightGray
        resources.ApplyResources(Me.btnMCE, "btnMCE")
        Me.btnMCE.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnMCE.Name = "btnMCE"
        Me.btnMCE.Tag = "1"
        Me.btnMCE.UseVisualStyleBackColor = False
        Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1})
        Me.MenuItem1.Index = 0
        resources.ApplyResources(Me.MenuItem1, "MenuItem1")
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Panel2.Name = "Panel2"
        Me.ComboBoxTestLocation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.ComboBoxTestLocation, "ComboBoxTestLocation")
        Me.ComboBoxTestLocation.FormattingEnabled = True
        Me.ComboBoxTestLocation.Name = "ComboBoxTestLocation"
        resources.ApplyResources(Me.btnRefresh, "btnRefresh")
        Me.btnRefresh.ImageList = Me.ImageList1
        Me.btnRefresh.Name = "btnRefresh"
        Me.ToolTip1.SetToolTip(Me.btnRefresh, resources.GetString("btnRefresh.ToolTip"))
        Me.btnRefresh.UseVisualStyleBackColor = True
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "retest.ico")
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.ComboBoxTestLocation)
        Me.Controls.Add(Me.numberOfTestsNumLabel)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.numberOfTestsLabel)
        Me.Controls.Add(Me.btnEMAX)
        Me.Controls.Add(Me.btnMCE)
        Me.Menu = Me.MainMenu1
        Me.Name = "TestHistoryForm"
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' This is called after construction to fill the form; the constructor alone loads no data.
    ''' </summary>
    Public Sub start()
        ' The charting component is fetched once and reused when start runs again.
        If _charting Is Nothing Then _charting = _ui.getComponentRef("Charting")
        ' Every start resets the selection to "1" before loading, so a choice made earlier is not
        ' carried over.
        _comboSelection = CStr(1)
        ' Runs after _comboSelection is set, so loading always sees "1" on each start call.
        startLoading()
    End Sub

End Class

End Namespace
