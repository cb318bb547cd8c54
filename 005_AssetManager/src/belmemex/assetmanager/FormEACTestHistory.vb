' Implements a Windows form that shows an asset's test history, with a left tab control of
' sections and a right tab control of test types. Callers first fill the asset fields through the
' write-only properties and then call one of the start overloads. The parameterless overload loads
' every tab from the summary dataset. The other two load one tech class panel, then select a test
' tab and, optionally, a section tab. setActiveSelection copies the chosen tab attributes and the
' asset fields into the shared UI object's activeSelection.testHistory and into form-local copies.
Imports C1.C1Chart
Imports belmemex.assetmanager.belmemexTechSummaryAttribs
Imports belmemex.type.analysis.test.tech
Imports ZenroLin
Imports ZenroLinVB.Extensions
Imports BelmemexTypes
Imports PdmBllBase
Imports scottplot
Imports TrendUserControl
Imports AxDEVEXPRESSLib
Imports eac1633
Imports Newtonsoft.Json
Imports eacDefinitions.Enums
Imports eacDefinitions
Imports ZenroLin.hwlib
Imports System.ComponentModel
Imports belmemex.util

Namespace belmemex.assetmanager
    Partial Public Class FormEACTestHistory
        Inherits Global.belmemex.util.BelmemexForm

        Dim dataGraphMenuItem As ToolStripMenuItem

        Friend Shared formname As String = "formtesthistory"
        ''' <summary>
        ''' Each access looks the component up by name in References again instead of caching it,
        ''' and returns it as a late-bound Object.
        ''' </summary>
        Private ReadOnly Property _report() As Object
            Get
                Return References.GetComponentRef("Report")
            End Get
        End Property
        Private ReadOnly Property _charting() As Object
            Get
                Return References.GetComponentRef("Charting")
            End Get
        End Property
        Private ReadOnly Property _aa() As Object
            Get
                Return References.GetComponentRef("Alert Alarm")
            End Get
        End Property
        ''' <summary>
        ''' _ui, _pdo and _azureBus hand back References members typed as Object, so members such as
        ''' activeSelection are resolved late-bound and a misspelt member only fails at run time.
        ''' </summary>
        Private ReadOnly Property _ui() As Object
            Get
                Return References.UI
            End Get
        End Property
        Private ReadOnly Property _pdo() As Object
            Get
                Return References.Pdo
            End Get
        End Property
        Private ReadOnly Property _azureBus() As Object
            Get
                Return References.AzureBus
            End Get
        End Property

        Dim _memberSpreadSender As Object
        Dim _memberSpreadEvent As Object

        Dim _tabPageLeft As System.Windows.Forms.TabPage
        Dim _leftTabControl As System.Windows.Forms.TabControl
        Dim _rightTabControl As System.Windows.Forms.TabControl
        ''' <summary>
        ''' Passed to ScrollFirstColumnIntoView by the three-argument start overload, so it must
        ''' already hold the selected test tab's attributes when that overload finishes.
        ''' </summary>
        Dim _rightTabAttribs As belmemexTechSummaryAttribs
        Dim _assetInterface As AssetInterface
        Dim _testLocName As String
        Dim _assetOrgSiteVal As String
        Dim _assetUUIDVal As String
        Dim _gmtDateTime As String
        ''' <summary>
        ''' Declared as String; start() assigns the Integer 1, which the language's implicit
        ''' conversion stores as "1".
        ''' </summary>
        Dim _comboSelection As String
        Dim _assetLocationVal As String
        Dim _assetSummaryPanelVal As Object
        Dim _lcAALocalAs As String
        Dim _asDBSite As String
        Dim _asDBID As String
        Dim _asTypeCode As String
        Dim _assetName As String
        Dim _lcAATmpID As String
        Dim _belmemexASTypeID As String
        Dim _belmemexTechSummaryListDS As DataSet
        Dim _assetDS As DataSet
        ''' <summary>
        ''' Both flags begin True in the constructor, and SelectTestTab sets _firstNumTestsRunOnce
        ''' back to True before each inner tab reload.
        ''' </summary>
        Dim _isBaselineCalculated As Boolean
        Dim _firstNumTestsRunOnce As Boolean
        Dim _baselineRight As Boolean
        Dim _deleteTestRight As Boolean

        ''' <summary>
        ''' Indexed by the left tab's selected index and holding the right tab index viewed there.
        ''' SelectTestTab writes into it, so it must already be sized to at least the left tab count
        ''' by then, or the write throws.
        ''' </summary>
        Private _viewedTests() As Integer
        Private _maxSpreadRows As Integer = 31
        Private _maxSpreadCols As Integer = 7
        Private _doNotIncludeAdditionalBaseline As Integer = 0

        'added per BELMEMEX1448
        Private _showAllTestsLastToggleButtonRef As ToolStripMenuItem
        Private _checkedPlainButtonAsset As ToolStripMenuItem
        Private _checkedPlainButtonGlobal As ToolStripMenuItem
        Private _checkedPlainButtonModel As ToolStripMenuItem
        Private _rawDataButton As ToolStripMenuItem
        Private _menuBar As New MenuStrip

        Friend _FpSpread1 As FarPoint.Win.Spread.FpSpread
        Friend _FpSpread1_Sheet1 As FarPoint.Win.Spread.SheetView

        Public isLoadedByAssetSummary As Boolean = False
        Private _currentTaskID As String '1309
        Private _testUpsynced As Boolean = False '2420

        ''' <summary>
        ''' Declared WithEvents so that Handles clauses can attach to their Tick events.
        ''' </summary>
        Private WithEvents _timerCheckTaskCompleted As System.Windows.Forms.Timer '2420
        Private WithEvents _timerWaitingForTaskTimeout As System.Windows.Forms.Timer '2420

        ''' <summary>
        ''' Private copies of the active selection, written by setActiveSelection and by the
        ''' asset_org_site setter, that stay on this form even if the shared selection object
        ''' changes.
        ''' </summary>
        Private _belmemexASSectIDLocalCopy As String
        Private _belmemexASSectNameLocalCopy As String
        Private _belmemexHealthNameLocalCopy As String
        Private _testTypeIDLocalCopy As String
        Private _assetOrgSiteLocalCopy As String
        Private _lcColorCodeLocalCopy As String
        Private _lcHealthLevelID As Integer

        ''' <summary>
        ''' Pushes the test tab's section, class and test identifiers, together with every asset
        ''' field set through the properties, into the shared activeSelection.testHistory. Any field
        ''' not yet set is copied as Nothing.
        ''' </summary>
        Private Sub setActiveSelection(ByVal rightTabAttribs As belmemexTechSummaryAttribs)
            _ui.activeSelection.testHistory.belmemex_as_sect_id = rightTabAttribs.belmemex_as_sect_id
            _ui.activeSelection.testHistory.belmemex_as_sect_name = rightTabAttribs.belmemex_as_sect_name
            _ui.activeSelection.testHistory.belmemex_class_name = rightTabAttribs.belmemex_class_name
            _ui.activeSelection.testHistory.test_name = rightTabAttribs.test_name
            _ui.activeSelection.testHistory.test_type_id = rightTabAttribs.test_type_id
            _ui.activeSelection.testHistory.asset_org_site = _assetOrgSiteVal
            _ui.activeSelection.testHistory.asset_UUID = _assetUUIDVal
            _ui.activeSelection.testHistory.as_db_site = _asDBSite
            _ui.activeSelection.testHistory.as_db_id = _asDBID
            _ui.activeSelection.testHistory.as_type_code = _asTypeCode
            _ui.activeSelection.testHistory.asset_name = _assetName
            _ui.activeSelection.testHistory.lc_color_code = _lcColorCodeLocalCopy
            _ui.activeSelection.testHistory.belmemex_health_name = _belmemexHealthNameLocalCopy
            _ui.activeSelection.testHistory.lc_health_level_id = _lcHealthLevelID
            _ui.activeSelection.testHistory.lc_aa_tmp_id = _lcAATmpID

            _ui.activeSelection.testHistory.belmemex_as_type_id = _belmemexASTypeID
            _ui.activeSelection.testHistory.asset_location = Me.assetLocation
            _ui.activeSelection.testHistory.assetSummaryPanel = Me.assetSummaryPanel

            _belmemexASSectIDLocalCopy = rightTabAttribs.belmemex_as_sect_id
            _belmemexASSectNameLocalCopy = rightTabAttribs.belmemex_as_sect_name
            _testTypeIDLocalCopy = rightTabAttribs.test_type_id
            _assetOrgSiteLocalCopy = _assetOrgSiteVal
        End Sub

        ''' <summary>
        ''' Runs the designer setup after the base constructor, then marks the baseline as
        ''' calculated and the first test count as pending.
        ''' </summary>
        Public Sub New(ByRef references As ReferenceObjects)
            MyBase.New(references, True)

            InitializeComponent()

            _firstNumTestsRunOnce = True
            _isBaselineCalculated = True

        End Sub

        Private _assemblyLocation As String
        WriteOnly Property setAssemblyLocationRef() As String
            Set(ByVal value As String)
                _assemblyLocation = value
            End Set
        End Property

        Private _formInitialized As Boolean
        Public _finishedTask As Boolean = False

        ''' <summary>
        ''' Registers the form with the Azure bus parent list. If that throws, the error is
        ''' displayed and _formInitialized stays False.
        ''' </summary>
        Public Sub init(Optional ByVal is_initial_start As Boolean = False)
            Try
                AzureBus.AddObjectToParentList(Me)
                _formInitialized = True
            Catch ex As Exception
                Debug.DisplayError(ex, "error loading azure")
            End Try
        End Sub

        ''' <summary>
        ''' Loads every tab by setting the combo selection to "1" and running startLoading.
        ''' </summary>
        Public Sub start()  'using this method allows you to load all tests
            _comboSelection = 1
            startLoading()
        End Sub

        ''' <summary>
        ''' test_type_id is a String but SelectTestTab takes an Integer, so a non-numeric value
        ''' throws InvalidCastException on the call.
        ''' </summary>
        Public Sub start(belmemex_tech_class_id As String, test_type_id As String)
            Dim rightTabAttribs As belmemexTechSummaryAttribs

            _comboSelection = belmemex_tech_class_id
            showAllTests(False)
            LoadTechClassTypePanel(belmemex_tech_class_id)
            ' Keeps the right tab control hidden while SelectTestTab switches tabs; SelectTestTab
            ' shows it again when it finishes.
            _rightTabControl.Visible = False

            SelectTestTab(test_type_id)

            ' Reads whichever tab is selected after the search. If no tab matched, this is the tab
            ' that was selected before the call.
            Dim selectedTab As TabPage = _rightTabControl.TabPages(_rightTabControl.SelectedIndex)
            rightTabAttribs = selectedTab.Tag
            ScrollFirstColumnIntoView(rightTabAttribs, selectedTab)

        End Sub
        ''' <summary>
        ''' Compares each tab's test_type_id numerically, so a tag of "5" or "5.0" matches 5. The
        ''' loop does not stop at a match, so if several tabs match, the last one stays selected and
        ''' each match reloads the inner tab control.
        ''' </summary>
        Private Sub SelectTestTab(testTypeId As Integer)
            Dim rightTabAttribs As belmemexTechSummaryAttribs
            'Search for and select the right tab
            For i = 0 To _rightTabControl.TabPages.Count - 1
                rightTabAttribs = _rightTabControl.TabPages(i).Tag
                ' CDbl throws if a tab's test_type_id is Nothing or not numeric.
                If CDbl(rightTabAttribs.test_type_id) = testTypeId Then
                    _rightTabControl.SelectedIndex = _rightTabControl.TabPages(i).TabIndex
                    _firstNumTestsRunOnce = True
                    loadInnerTabControl(_rightTabControl, 0)  '0=Leave baseline alone
                    'make note that this test was viewed
                    _viewedTests(_leftTabControl.SelectedIndex) = _rightTabControl.SelectedIndex

                End If
            Next
            Me._rightTabControl.Visible = True
        End Sub
        ''' <summary>
        ''' Same as the two-argument overload, except that it first selects the left section tab
        ''' whose belmemex_as_sect_id equals the given id. The comparison is an exact string match,
        ''' so a differently formatted id finds no tab.
        ''' </summary>
        Public Sub start(belmemex_tech_class_id As String, test_type_id As String, belmemex_as_sect_id As String)
            _comboSelection = belmemex_tech_class_id
            showAllTests(False)
            LoadTechClassTypePanel(belmemex_tech_class_id)


            Dim leftTabAttribs As belmemexTechSummaryAttribs
            'Search for and select the left tab
            For i = 0 To _leftTabControl.TabPages.Count - 1
                leftTabAttribs = _leftTabControl.TabPages(i).Tag
                If leftTabAttribs.belmemex_as_sect_id = belmemex_as_sect_id Then

                    _leftTabControl.SelectedIndex = i

                    ' Calls the handler directly so that its work runs even when SelectedIndex
                    ' already equalled i, a case in which no change event fires.
                    leftTabControl_SelectedIndexChanged(_leftTabControl, New System.EventArgs)
                End If
            Next
            SelectTestTab(test_type_id)

            ' Uses the _rightTabAttribs field, not the attributes of the tab SelectTestTab just
            ' selected.
            ScrollFirstColumnIntoView(_rightTabAttribs, _rightTabControl.TabPages(_rightTabControl.SelectedIndex))
            Me._rightTabControl.Visible = True

        End Sub
        ''' <summary>
        ''' Clears the GMT time before loading the tabs from _belmemexTechSummaryListDS. A load
        ''' failure is reported in a translated message box instead of being rethrown.
        ''' </summary>
        Private Sub startLoading()
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            resetGmtToNothing()
            Try
                loadTabControl(_belmemexTechSummaryListDS)
            Catch ex As Exception
                MessageBox.Show(MultiLang.Translate("There was an error in loading controls for the tabs."), MultiLang.Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            ' The cursor is left as AppStarting rather than being reset to Default.
            System.Windows.Forms.Cursor.Current = Cursors.AppStarting
        End Sub
        WriteOnly Property setAssetInterface As Object
            Set(ByVal value As Object)
                _assetInterface = value
            End Set
        End Property

        WriteOnly Property AssetName() As String
            Set(ByVal value As String)
                _assetName = value
            End Set
        End Property

        WriteOnly Property as_db_site() As String
            Set(ByVal value As String)
                _asDBSite = value
            End Set
        End Property

        WriteOnly Property as_db_id() As String
            Set(ByVal value As String)
                _asDBID = value
            End Set
        End Property

        WriteOnly Property as_type_code() As String
            Set(ByVal value As String)
                _asTypeCode = value
            End Set
        End Property

        ''' <summary>
        ''' Writes both the working value and the local copy, so that the two match until
        ''' setActiveSelection runs again.
        ''' </summary>
        WriteOnly Property asset_org_site As String
            Set(ByVal value As String)
                _assetOrgSiteVal = value
                _assetOrgSiteLocalCopy = value
            End Set
        End Property

        ''' <summary>
        ''' The backing field is a String, so any Object assigned here is converted to a string by
        ''' the implicit conversion, and a value that cannot convert throws.
        ''' </summary>
        Property assetLocation() As Object
            Get
                Return Me._assetLocationVal
            End Get
            Set(ByVal value As Object)
                Me._assetLocationVal = value
            End Set
        End Property

        Property assetSummaryPanel() As Object
            Get
                Return Me._assetSummaryPanelVal
            End Get
            Set(ByVal value As Object)
                Me._assetSummaryPanelVal = value
            End Set
        End Property

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

        Friend WithEvents Panel3 As System.Windows.Forms.Panel
        Friend WithEvents Panel2 As System.Windows.Forms.Panel
        Friend WithEvents numberOfTestsLabel As System.Windows.Forms.Label
        Friend WithEvents numberOfTestsNumLabel As System.Windows.Forms.Label
        Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
        Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
        Friend WithEvents PanelNamePlate As System.Windows.Forms.Panel
        Friend WithEvents PanelRightTop As System.Windows.Forms.Panel
        Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu

        ''' <summary>
        ''' Disposes the designer components container only on an explicit dispose, then lets the
        ''' base form release its own resources.
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub
        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            components = New System.ComponentModel.Container()
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormEACTestHistory))
            Me.ContextMenu1 = New System.Windows.Forms.ContextMenu()
            Me.MenuItem1 = New System.Windows.Forms.MenuItem()
            Me.Panel3 = New System.Windows.Forms.Panel()
            Me.PanelNamePlate = New System.Windows.Forms.Panel()
            Me.PanelRightTop = New System.Windows.Forms.Panel()
            Me.numberOfTestsNumLabel = New System.Windows.Forms.Label()
            Me.numberOfTestsLabel = New System.Windows.Forms.Label()
            Me.Panel2 = New System.Windows.Forms.Panel()
            Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
            Me.Panel3.SuspendLayout()
            Me.PanelRightTop.SuspendLayout()
            Me.SuspendLayout()
            '
            'ContextMenu1
            '
            Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1})
            '
            'MenuItem1
            '
            Me.MenuItem1.Index = 0
            resources.ApplyResources(Me.MenuItem1, "MenuItem1")
            '
            'Panel3
            '
            Me.Panel3.BackColor = System.Drawing.Color.White
            Me.Panel3.Controls.Add(Me.PanelNamePlate)
            Me.Panel3.Controls.Add(Me.PanelRightTop)
            resources.ApplyResources(Me.Panel3, "Panel3")
            Me.Panel3.Name = "Panel3"
            '
            'PanelNamePlate
            '
            resources.ApplyResources(Me.PanelNamePlate, "PanelNamePlate")
            Me.PanelNamePlate.Name = "PanelNamePlate"
            '
            'PanelRightTop
            '
            Me.PanelRightTop.Controls.Add(Me.numberOfTestsNumLabel)
            Me.PanelRightTop.Controls.Add(Me.numberOfTestsLabel)
            resources.ApplyResources(Me.PanelRightTop, "PanelRightTop")
            Me.PanelRightTop.Name = "PanelRightTop"
            '
            'numberOfTestsNumLabel
            '
            resources.ApplyResources(Me.numberOfTestsNumLabel, "numberOfTestsNumLabel")
            Me.numberOfTestsNumLabel.Name = "numberOfTestsNumLabel"
            '
            'numberOfTestsLabel
            '
            resources.ApplyResources(Me.numberOfTestsLabel, "numberOfTestsLabel")
            Me.numberOfTestsLabel.Name = "numberOfTestsLabel"
            '
            'Panel2
            '
            Me.Panel2.BackColor = System.Drawing.SystemColors.Control
            resources.ApplyResources(Me.Panel2, "Panel2")
            Me.Panel2.Name = "Panel2"
            '
            'FormEACTestHistory
            '
            resources.ApplyResources(Me, "$this")
            Me.Controls.Add(Me.Panel2)
            Me.Controls.Add(Me.Panel3)
            Me.Menu = Me.MainMenu1
            Me.Name = "FormEACTestHistory"
            Me.Panel3.ResumeLayout(False)
            Me.PanelRightTop.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub

    End Class
End Namespace
