' Holds the state of a test-history window: asset identity, the selected section and test type,
' baseline flags, spread grid sizes and menu item references, plus a cache of process-layer test
' objects kept per form. The report, charting and alarm components are looked up by name through a
' ReferenceObjects instance, and the UI, data and bus references come from the same instance. The
' cache is keyed by the pair of test type id and section id, and lookups, replacements and
' removals all match on both values. When a right-hand tab is chosen, setActiveSelection writes
' the tab's attributes and the asset's identity into the shared UI selection object and refreshes
' cached test and baseline data for that pair.
Imports System.Data.Common
Imports System.ComponentModel
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.Runtime.InteropServices.Marshal
Imports BELMEMEX.DataDictionary
Imports BELMEMEX.Common
Imports BELMEMEX.DataDictionary.SQLDataDictionary
Imports ScottPlot
Imports Newtonsoft


Namespace belmemex.assetmanager
    Partial Public Class FormTestHistory
        Inherits System.Windows.Forms.Form

        Public isLoadedByAssetSummary As Boolean = False


        Private _dataGraphMenuItem As ToolStripMenuItem

        ''' <summary>
        ''' Source of every component, UI, data and bus reference exposed by the properties below;
        ''' it must be assigned before any of those properties is read, or the getters throw a
        ''' NullReferenceException.
        ''' </summary>
        Private _references As ReferenceObjects
        Private _memberSpreadSender As Object
        Private _memberSpreadEvent As Object
        Private _tabPageLeft As System.Windows.Forms.TabPage
        Private _leftTabControl As System.Windows.Forms.TabControl
        Private _rightTabControl As System.Windows.Forms.TabControl
        Private _rightTabAttribs As belmemexTechSummaryAttribs
        Private _assetInterface As AssetInterface

        ''' <summary>
        ''' Created at declaration, so the cache methods can run before anything is loaded;
        ''' SetProcessLayerTestObject keeps one entry per test type id and section id pair by
        ''' replacing rather than appending.
        ''' </summary>
        Private _cacheTestList As New List(Of ProcessLayerTestObject)
        Private _testLocName As String

        Private _assetOrgSiteVal As String
        Private _assetUUIDVal As String

        Private _gmtDateTime As String
        Private _comboSelection As String
        Private _segmentUUID As String

        'Align these variables to the values in the viewState Table
        Private _assetLocationVal As String
        Private _assetSummaryPanelVal As Object
        Private _lcAALocalAs As String
        Private _asDBSite As String 'as_db_site
        Private _asDBID As String 'as_db_id
        Private _asTypeCode As String 'as_type_code
        Private _assetName As String 'asset_name
        Private _lcAATmpID As String 'lc_aa_tmp_id
        Private _belmemexASTypeID As String 'belmemex_as_type_id
        Private _belmemexTechSummaryListDS As DataSet
        Private _assetDS As DataSet

        Private _isBaselineCalculated As Boolean
        Private _firstNumTestsRunOnce As Boolean
        Private _baselineRight As Boolean
        Private _deleteTestRight As Boolean
        Private _viewedTests() As Integer
        Private _maxSpreadRows As Integer = 31
        Private _maxSpreadCols As Integer = 7
        Private _isBaseline As Integer = 0

        Private _showAllTestsLastToggleButtonRef As ToolStripMenuItem


        Private _checkedPlainButtonAsset As ToolStripMenuItem
        Private _checkedPlainButtonGlobal As ToolStripMenuItem
        Private _checkedPlainButtonModel As ToolStripMenuItem
        Private _rawDataMenuItem As ToolStripMenuItem
        Private _scmConfigmenuItem As ToolStripMenuItem
        Private _maxDateSelectionMenuItem As ToolStripMenuItem
        Private _menuBar As MenuStrip = New MenuStrip()

        Private _nonEac As Boolean = True
        Private _formInitFromNonTestHistoryButton As Boolean = False

        Private _dateListCountPrev As Integer = 0
        Private _dateListCountNext As Integer = 0

        Private _sectID As Integer
        Private _testTypeID As Integer
        Private _pageInterval As Integer = 10
        Private _plTestPACKAGE As Object
        Private _haveBaseline As Boolean
        Private _isBaselineAnchored As Boolean
        Private _dateStringForBaseline As String = ""
        Private _dateList As List(Of String)
        Private _dateListBaseline As List(Of String)

        Friend _FpSpread1 As FarPoint.Win.Spread.FpSpread
        Friend _FpSpread1_Sheet1 As FarPoint.Win.Spread.SheetView
        Friend WithEvents ConditionCodeControl1 As Global.belmemex.util.healthLevelControl
        Friend WithEvents btnEMAX As System.Windows.Forms.Button
        Friend WithEvents btnMCE As System.Windows.Forms.Button
        ''' <summary>
        ''' Copies of the last selection written by setActiveSelection, held on the form so they can
        ''' be read without going back to the shared UI object.
        ''' </summary>
        Dim _belmemexASSectIDLocalCopy As String
        Dim _belmemexASSectNameLocalCopy As String
        Dim _belmemexHealthNameLocalCopy As String
        Dim _testTypeIDLocalCopy As String
        Dim _assetOrgSiteLocalCopy As String
        Dim _lcColorCodeLocalCopy As String
        Dim _lcHealthLevelID As Integer
        Friend WithEvents ComboBoxTestLocation As ComboBox
        Friend WithEvents btnBack As System.Windows.Forms.Button
        Friend WithEvents btnBELMEMEX As System.Windows.Forms.Button
        Friend WithEvents maxDatePanel As Panel
        Friend WithEvents deleteMaxDateBtn As Button
        Friend WithEvents maxDateLabel As System.Windows.Forms.Label
        Private reportButton As ToolStripMenuItem

        Friend Shared formname As String = "formtesthistory"

        ''' <summary>
        ''' Each read calls GetComponentRef again and the form stores nothing; the result is typed
        ''' Object, so member calls on it are bound late, at run time.
        ''' </summary>
        Private ReadOnly Property _report As Object
            Get
                Return _references.GetComponentRef("Report")
            End Get
        End Property

        Private ReadOnly Property _charting As Object
            Get
                Return _references.GetComponentRef("Charting")
            End Get
        End Property

        Private ReadOnly Property _aa As Object
            Get
                Return _references.GetComponentRef("Alert Alarm")
            End Get
        End Property

        Private ReadOnly Property _ui As Object
            Get
                Return _references.UI
            End Get
        End Property

        Private ReadOnly Property _pdo As Object
            Get
                Return _references.Pdo
            End Get
        End Property

        Private ReadOnly Property _azureBus As Object
            Get
                Return _references.AzureBus
            End Get
        End Property

        ''' <summary>
        ''' Linear search that returns the first entry whose type id and section id both equal the
        ''' arguments. It returns Nothing when no entry matches, and also when the cache is empty or
        ''' any exception occurs. For example, a request for type 3, section 12 skips an entry with
        ''' type 3, section 11.
        ''' </summary>
        Private Function GetProcessLayerTestObject(belmemex_test_type_id As Integer, belmemex_as_sect_id As Integer) As ProcessLayerTestObject
            Try
                For Each test_obj As ProcessLayerTestObject In _cacheTestList
                    If test_obj.PDMATESTTYPEID = belmemex_test_type_id And test_obj.PDMATESTSECTID = belmemex_as_sect_id Then
                        Return test_obj
                    End If
                Next
                Return Nothing
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Replaces the matching entry in the same slot, so its position in the list is kept, or
        ''' appends the object when no entry matches. An index loop is used because assigning into
        ''' the list inside For Each would make the enumerator throw. Exceptions are swallowed, so a
        ''' failure leaves the cache as it was at that point.
        ''' </summary>
        Private Sub SetProcessLayerTestObject(incoming_process_layer_test_object As ProcessLayerTestObject)
            Try
                Dim found As Boolean = False
                For index As Integer = 0 To _cacheTestList.Count - 1
                    Dim test_obj As ProcessLayerTestObject = _cacheTestList(index)
                    If test_obj.PDMATESTTYPEID = incoming_process_layer_test_object.PDMATESTTYPEID And _
                       test_obj.PDMATESTSECTID = incoming_process_layer_test_object.PDMATESTSECTID Then
                        _cacheTestList(index) = incoming_process_layer_test_object
                        found = True
                        Exit For
                    End If
                Next

                If Not found Then
                    _cacheTestList.Add(incoming_process_layer_test_object)
                End If
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Removes only the first matching entry. Exit Sub straight after Remove is required,
        ''' because the list has just changed under the For Each and advancing the enumerator would
        ''' throw. When nothing matches, the cache is left untouched.
        ''' </summary>
        Private Sub RemoveProcessLayerTestObject(belmemex_test_type_id As Integer, belmemex_as_sect_id As Integer)
            Try
                For Each test_obj As ProcessLayerTestObject In _cacheTestList
                    If test_obj.PDMATESTTYPEID = belmemex_test_type_id And test_obj.PDMATESTSECTID = belmemex_as_sect_id Then
                        _cacheTestList.Remove(test_obj)
                        Exit Sub
                    End If
                Next
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Copies the chosen tab's section, class, test name and test type into
        ''' _ui.activeSelection.testHistory, refreshes cached test and baseline data for that pair,
        ''' then adds the asset identity, health, alarm and location fields.
        ''' </summary>
        Private Sub setActiveSelection(ByVal right_tab_attribs As belmemexTechSummaryAttribs)
            _ui.activeSelection.testHistory.belmemex_as_sect_id = right_tab_attribs.belmemex_as_sect_id
            _ui.activeSelection.testHistory.belmemex_as_sect_name = right_tab_attribs.belmemex_as_sect_name
            _ui.activeSelection.testHistory.belmemex_class_name = right_tab_attribs.belmemex_class_name
            _ui.activeSelection.testHistory.test_name = right_tab_attribs.test_name
            _ui.activeSelection.testHistory.test_type_id = right_tab_attribs.test_type_id

            ' CInt converts the type and section ids for both cache calls. A value it cannot
            ' convert raises an exception that this method does not catch, and every later
            ' assignment, including the local copies, is then skipped.
            UpdateTestFromCache(CInt(right_tab_attribs.test_type_id), CInt(right_tab_attribs.belmemex_as_sect_id))
            GetBaselineFromCache(CInt(right_tab_attribs.test_type_id), CInt(right_tab_attribs.belmemex_as_sect_id))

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

            _ui.activeSelection.testHistory.asset_location = assetLocation
            _ui.activeSelection.testHistory.assetSummaryPanel = assetSummaryPanel


            ' The local copies are written last, so they change only after every earlier step has
            ' succeeded.
            _belmemexASSectIDLocalCopy = right_tab_attribs.belmemex_as_sect_id
            _belmemexASSectNameLocalCopy = right_tab_attribs.belmemex_as_sect_name
            _testTypeIDLocalCopy = right_tab_attribs.test_type_id
            _assetOrgSiteLocalCopy = _assetOrgSiteVal

        End Sub


        ''' <summary>
        ''' InitializeComponent must run first to build the designer controls; both flags are then
        ''' set to True, overriding their False defaults.
        ''' </summary>
        Public Sub New()
            InitializeComponent()

            _firstNumTestsRunOnce = True
            _isBaselineCalculated = True
        End Sub

        ''' <summary>
        ''' Designer-managed container that holds the components disposed along with the form.
        ''' </summary>
        Private components As System.ComponentModel.IContainer

#Region " Windows Form Designer generated code "

        Friend WithEvents Panel1 As System.Windows.Forms.Panel
        Friend WithEvents Panel3 As System.Windows.Forms.Panel
        Friend WithEvents Panel2 As System.Windows.Forms.Panel
        Friend WithEvents numberOfTestsLabel As System.Windows.Forms.Label
        Friend WithEvents numberOfTestsNumLabel As System.Windows.Forms.Label

        Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
        Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
        Friend WithEvents PanelNamePlate As System.Windows.Forms.Panel
        Friend WithEvents PanelRightTop As System.Windows.Forms.Panel
        Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
#End Region

    End Class
End Namespace
