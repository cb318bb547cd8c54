' Builds and drives a test-history window for one asset. The constructor stores the asset's
' identity through write-only properties and appends name, site and UUID to the caption.
' FormInitialize then loads reference objects, rights, the tech summary list and lookup datasets,
' and fills the combo box and nameplate. startLoading reads the summary list that FormInitialize
' fills, so FormInitialize needs to run before a start overload. The overloads either load the
' whole tab control or preload one tech class and select a test type tab, optionally inside a
' given section tab.
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Drawing
Imports FarPoint.Win.Spread
Imports AR = AssetManager.belmemex.assetmanager.AssetClass

Imports belmemex.assetmanager.Messages
Imports belmemex.util.settings
Imports AssetManager.belmemex.util
Imports belmemex.util.selection
Imports belmemex.util.summary
Imports Configuration


Imports Microsoft.Win32
Imports AssetManager.alarmsystem
Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormTestHistory
    Inherits Form

    ' Keeps track of last view test type selected within each asset class - left tab number = array position - stores right tab number


    Public Sub New(ByVal asset_org_site As String, ByVal asset_uuid As String, ByVal as_db_site As String, ByVal as_db_id As String, ByVal as_type_code As String, ByVal asset_name As String, Optional ByVal asset_location As String = "", Optional ByVal asset_summary_panel As Object = Nothing, Optional ByVal form_initialized_from_non_history_button As Boolean = False)
        InitializeComponent()
        Me.asset_org_site = asset_org_site
        Me.asset_UUID = asset_uuid
        ' The property setter casts the instance to AssetInterface and keeps it in
        ' _assetInterface.
        setAssetInterface = AssetInterface.GetInstance()
        Me.as_db_site = as_db_site
        Me.as_db_id = as_db_id
        Me.as_type_code = as_type_code
        Me.AssetName = asset_name
        _formInitFromNonTestHistoryButton = form_initialized_from_non_history_button
        ' Appends to the caption set from resources in InitializeComponent, so InitializeComponent
        ' must run first.
        Text = Text & asset_name & "   " & asset_org_site & " : " & asset_uuid
        ' An empty location leaves assetLocation at its current value instead of overwriting it.
        If asset_location <> "" Then assetLocation = asset_location
        If asset_summary_panel IsNot Nothing Then assetSummaryPanel = asset_summary_panel
        _firstNumTestsRunOnce = True
        _isBaselineCalculated = True
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on an explicit Dispose; the finalizer path skips
        ' straight to the base class.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormTestHistory))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnBELMEMEX = New System.Windows.Forms.Button()
        Me.btnBack = New System.Windows.Forms.Button()
        Me.ComboBoxTestLocation = New System.Windows.Forms.ComboBox()
        Me.ConditionCodeControl1 = New Global.belmemex.util.healthLevelControl()
        Me.btnEMAX = New System.Windows.Forms.Button()
        Me.btnMCE = New System.Windows.Forms.Button()
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.PanelNamePlate = New System.Windows.Forms.Panel()
        Me.PanelRightTop = New System.Windows.Forms.Panel()
        Me.numberOfTestsNumLabel = New System.Windows.Forms.Label()
        Me.numberOfTestsLabel = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.maxDatePanel = New System.Windows.Forms.Panel()
        Me.maxDateLabel = New System.Windows.Forms.Label()
        Me.deleteMaxDateBtn = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.PanelRightTop.SuspendLayout()
        Me.maxDatePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.maxDatePanel)
        Me.Panel1.Controls.Add(Me.btnBELMEMEX)
        Me.Panel1.Controls.Add(Me.btnBack)
        Me.Panel1.Controls.Add(Me.ComboBoxTestLocation)
        Me.Panel1.Controls.Add(Me.ConditionCodeControl1)
        Me.Panel1.Controls.Add(Me.btnEMAX)
        Me.Panel1.Controls.Add(Me.btnMCE)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'btnBELMEMEX
        '
        Me.btnBELMEMEX.BackColor = System.Drawing.Color.LightSteelBlue
        Me.btnBELMEMEX.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.btnBELMEMEX.FlatAppearance.MouseDownBackColor = System.Drawing.Color.DarkGray
        Me.btnBELMEMEX.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightGray
        resources.ApplyResources(Me.btnBELMEMEX, "btnBELMEMEX")
        Me.btnBELMEMEX.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnBELMEMEX.Name = "btnBELMEMEX"
        Me.btnBELMEMEX.Tag = "2"
        Me.btnBELMEMEX.UseVisualStyleBackColor = False
        '
        'btnBack
        '
        resources.ApplyResources(Me.btnBack, "btnBack")
        Me.btnBack.Name = "btnBack"
        Me.btnBack.UseVisualStyleBackColor = True
        '
        'ComboBoxTestLocation
        '
        Me.ComboBoxTestLocation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.ComboBoxTestLocation, "ComboBoxTestLocation")
        Me.ComboBoxTestLocation.FormattingEnabled = True
        Me.ComboBoxTestLocation.Name = "ComboBoxTestLocation"
        '
        'ConditionCodeControl1
        '
        resources.ApplyResources(Me.ConditionCodeControl1, "ConditionCodeControl1")
        Me.ConditionCodeControl1.AssetDS = Nothing
        Me.ConditionCodeControl1.HealthColor = System.Drawing.Color.Empty
        Me.ConditionCodeControl1.HealthLevelID = 0
        Me.ConditionCodeControl1.HealthName = Nothing
        Me.ConditionCodeControl1.Name = "ConditionCodeControl1"
        Me.ConditionCodeControl1.References = Nothing
        Me.ConditionCodeControl1.SelectedAsset = Nothing
        '
        'btnEMAX
        '
        Me.btnEMAX.BackColor = System.Drawing.Color.LightSteelBlue
        Me.btnEMAX.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.btnEMAX.FlatAppearance.MouseDownBackColor = System.Drawing.Color.DarkGray
        Me.btnEMAX.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightGray
        resources.ApplyResources(Me.btnEMAX, "btnEMAX")
        Me.btnEMAX.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnEMAX.Name = "btnEMAX"
        Me.btnEMAX.Tag = "2"
        Me.btnEMAX.UseVisualStyleBackColor = False
        '
        'btnMCE
        '
        Me.btnMCE.BackColor = System.Drawing.Color.LightSteelBlue
        Me.btnMCE.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.btnMCE.FlatAppearance.MouseDownBackColor = System.Drawing.Color.DarkGray
        Me.btnMCE.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightGray
        resources.ApplyResources(Me.btnMCE, "btnMCE")
        Me.btnMCE.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnMCE.Name = "btnMCE"
        Me.btnMCE.Tag = "1"
        Me.btnMCE.UseVisualStyleBackColor = False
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
        'maxDatePanel
        '
        Me.maxDatePanel.Controls.Add(Me.deleteMaxDateBtn)
        Me.maxDatePanel.Controls.Add(Me.maxDateLabel)
        resources.ApplyResources(Me.maxDatePanel, "maxDatePanel")
        Me.maxDatePanel.Name = "maxDatePanel"
        '
        'maxDateLabel
        '
        resources.ApplyResources(Me.maxDateLabel, "maxDateLabel")
        Me.maxDateLabel.Name = "maxDateLabel"
        '
        'deleteMaxDateBtn
        '
        resources.ApplyResources(Me.deleteMaxDateBtn, "deleteMaxDateBtn")
        Me.deleteMaxDateBtn.Name = "deleteMaxDateBtn"
        Me.deleteMaxDateBtn.UseVisualStyleBackColor = True
        '
        'FormTestHistory
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel1)
        Me.Menu = Me.MainMenu1
        Me.Name = "FormTestHistory"
        Me.Panel1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.PanelRightTop.ResumeLayout(False)
        Me.maxDatePanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Public Sub start()
        ' The default selection is the string "1".
        _comboSelection = CStr(1)
        startLoading()
    End Sub

    Public Sub start(ByVal belmemex_tech_class_id As String, ByVal test_type_id As String)
        _comboSelection = belmemex_tech_class_id
        showAllTests(False, False)
        ' The id string is converted to an integer and then to the tech class enum; a non-numeric
        ' id throws here.
        LoadTechClassTypePanel(CType(CInt(belmemex_tech_class_id), ZenroLin.BelmemexTechClass))
        ' Kept hidden while the tab is chosen; SelectTestTab makes it visible again once its loop
        ' ends.
        _rightTabControl.Visible = False
        SelectTestTab(CInt(test_type_id))
        ' If no tab matched the test type, this reads whatever tab was already selected.
        Dim selectedPage As TabPage = _rightTabControl.TabPages(_rightTabControl.SelectedIndex)
        Dim selectedAttribs As belmemexTechSummaryAttribs = CType(selectedPage.Tag, belmemexTechSummaryAttribs)
        ScrollFirstColumnIntoView(selectedAttribs, selectedPage)
    End Sub

    ''' <summary>
    ''' Scans every right-hand tab without stopping, so when several tabs carry the same test type
    ''' the last one wins. The control is shown again even when nothing matches.
    ''' </summary>
    Private Sub SelectTestTab(ByVal test_type_id As Integer)
        Dim attribs As belmemexTechSummaryAttribs
        For i As Integer = 0 To _rightTabControl.TabPages.Count - 1
            attribs = CType(_rightTabControl.TabPages(i).Tag, belmemexTechSummaryAttribs)
            If attribs.test_type_id = test_type_id Then
                _rightTabControl.SelectedIndex = _rightTabControl.TabPages(i).TabIndex
                _firstNumTestsRunOnce = True
                ' The flag is set to True again so the inner tab load repeats its first-run
                ' handling for the newly chosen tab.
                loadInnerTabControl(_rightTabControl, 0)
                ' Records the chosen right tab under the current left tab index, so each left tab
                ' keeps its own last-viewed test type.
                _viewedTests(_leftTabControl.SelectedIndex) = _rightTabControl.SelectedIndex
            End If
        Next
        _rightTabControl.Visible = True
    End Sub

    Public Sub start(ByVal belmemex_tech_class_id As String, ByVal test_type_id As String, ByVal belmemex_as_sect_id As String)
        _comboSelection = belmemex_tech_class_id
        showAllTests(False, False)
        LoadTechClassTypePanel(CType(CInt(belmemex_tech_class_id), ZenroLin.BelmemexTechClass))
        Dim attribs As belmemexTechSummaryAttribs
        ' Finds the left tab whose section id matches; with duplicates the last match stays
        ' selected.
        For i As Integer = 0 To _leftTabControl.TabPages.Count - 1
            attribs = CType(_leftTabControl.TabPages(i).Tag, belmemexTechSummaryAttribs)
            If attribs.belmemex_as_sect_id = belmemex_as_sect_id Then
                _leftTabControl.SelectedIndex = i
                ' Calls the handler directly so the right-hand tabs for that section are loaded
                ' before SelectTestTab searches them.
                leftTabControl_SelectedIndexChanged(_leftTabControl, New EventArgs())
            End If
        Next
        SelectTestTab(CInt(test_type_id))
        ' Unlike the two-argument overload, this takes the attributes from _rightTabAttribs rather
        ' than from the page's Tag.
        ScrollFirstColumnIntoView(_rightTabAttribs, _rightTabControl.TabPages(_rightTabControl.SelectedIndex))
        _rightTabControl.Visible = True
    End Sub

    Private Sub startLoading()
        Cursor.Current = Cursors.WaitCursor
        resetGmtToNothing()
        Try
            ' A load failure is shown to the user and not rethrown, so the form stays open with
            ' whatever tabs were built.
            loadTabControl(_belmemexTechSummaryListDS)
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("There was an error in loading controls for the tabs."), MultiLang.Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' Runs whether or not loading failed, so the wait cursor is always cleared.
        Cursor.Current = Cursors.AppStarting
    End Sub

    Public WriteOnly Property setAssetInterface() As Object
        Set(ByVal value As Object)
            _assetInterface = CType(value, AssetInterface)
        End Set
    End Property

    Public WriteOnly Property AssetName() As String
        Set(ByVal value As String)
            _assetName = value
        End Set
    End Property

    Public WriteOnly Property as_db_site() As String
        Set(ByVal value As String)
            _asDBSite = value
        End Set
    End Property

    Public WriteOnly Property as_db_id() As String
        Set(ByVal value As String)
            _asDBID = value
        End Set
    End Property

    Public WriteOnly Property as_type_code() As String
        Set(ByVal value As String)
            _asTypeCode = value
        End Set
    End Property

    Public WriteOnly Property asset_org_site As String
        Set(ByVal value As String)
            _assetOrgSiteVal = value
            ' Both fields start with the same site value.
            _assetOrgSiteLocalCopy = value
        End Set
    End Property

    Public Property assetLocation() As Object
        Get
            Return _assetLocationVal
        End Get
        Set(ByVal value As Object)
            _assetLocationVal = value
        End Set
    End Property

    Public Property assetSummaryPanel() As Object
        Get
            Return _assetSummaryPanelVal
        End Get
        Set(ByVal value As Object)
            _assetSummaryPanelVal = value
        End Set
    End Property

    Public Property asset_UUID() As String
        Get
            Return _assetUUIDVal
        End Get
        Set(ByVal value As String)
            _assetUUIDVal = value
        End Set
    End Property

    Public Sub FormInitialize(ByVal reference_objects As ReferenceObjects)
        Try
            maxDatePanel.Visible = False
            _references = reference_objects
            ' _nonEac is simply the negation of this flag.
            Dim isLastTestEvent As Boolean = CBool(reference_objects.UI.activeselection.testhistory.EAMLastTestEvent)
            If isLastTestEvent Then
                _nonEac = False
            Else
                _nonEac = True
            End If
            _lcAATmpID = reference_objects.ActiveAsset.lc_aa_tmp_id
            _belmemexASTypeID = reference_objects.ActiveAsset.belmemex_as_type_id
            _lcColorCodeLocalCopy = reference_objects.ActiveAsset.lc_color_code
            _belmemexHealthNameLocalCopy = reference_objects.ActiveAsset.belmemex_health_name
            _lcHealthLevelID = CInt(reference_objects.ActiveAsset.lc_health_level_id)
            ' The segment comes from _ui, not from reference_objects.
            _segmentUUID = CStr(_ui.activeSelection.Segment.segment_uuid)
            ' checkRights reads _references, so it must stay after the assignment above.
            checkRights()
            initMenu()
            _belmemexTechSummaryListDS = _pdo.getBelmeMexTechSummaryByAssetList(_assetUUIDVal)
            ' A missing list is reported but not fatal; the combo box below is still loaded with
            ' Nothing.
            If _belmemexTechSummaryListDS Is Nothing Then
                MessageBox.Show(MultiLang.Translate("Unable to retrieve Asset Tech Summary"), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            ' Each lookup dataset is fetched only when _aa does not already hold it, so repeated
            ' initialization reuses it.
            If _aa.mExceptionDataSet Is Nothing Then
                _aa.setExceptionDataSet = _pdo.getMlocExceptionList()
            End If
            If _aa.mOverRangeDataSet Is Nothing Then
                _aa.setOverRangeDataSet = _pdo.getMlocOverRangeList()
            End If
            If _aa.mTextDataSet Is Nothing Then
                _aa.setTextDataSet = _pdo.getMlocTextList()
            End If
            ' Takes the left tab control off the form.
            Me.Controls.Remove(_leftTabControl)
            loadTechTypeComboBox(_belmemexTechSummaryListDS)
            ConditionCodeControl1.Initialize(reference_objects, reference_objects.ActiveAsset, Nothing)
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("There was an error in initalizing test history."), MultiLang.Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' Kept in its own Try so the nameplate is still attempted when the initialization above
        ' failed.
        Try
            loadNamePlatePanel()
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("There was an error in loading nameplate."), MultiLang.Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub checkRights()
        Try
            ' Outside standalone mode both rights are queried from the agent's rights; in
            ' standalone mode both are granted.
            If Not (_references.ActiveSelection.appMode = AppMode.Standalone) Then
                _baselineRight = _references.ActiveSelection.agentrights.checkRights(2, "")
                _deleteTestRight = _references.ActiveSelection.agentrights.checkRights(6, "")
            Else
                _baselineRight = True
                _deleteTestRight = True
            End If
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("There was an error in checking rights."), MultiLang.Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Public Sub updateAssetInfo(ByVal asset_UUID As String, ByVal asset_org_site As String, ByVal as_db_site As String, ByVal as_db_id As String, ByVal as_type_code As String, ByVal asset_dataset As DataSet)
        ' Ignores the update unless all five identity values match this form, e.g. the same UUID
        ' at a different org site is not applied.
        If asset_UUID <> _assetUUIDVal Or asset_org_site <> _assetOrgSiteVal Or as_db_id <> _asDBID Or as_db_site <> _asDBSite Or as_type_code <> _asTypeCode Then Return
        ' Reads the first row of the "asset" table; an empty table throws here.
        _assetName = CStr(asset_dataset.Tables("asset").Rows(0)("user_tag_ident"))
        Text = MultiLang.Translate("Test History - ") & _assetName
        ' Asset and menu refresh runs only when the local-as value or the temporary id differs
        ' from the stored copies.
        If asset_dataset.Tables("asset").Rows(0)("lc_aa_local_as").ToString() <> _lcAALocalAs Or asset_dataset.Tables("asset").Rows(0)("lc_aa_tmp_id").ToString() <> _lcAATmpID Then refreshAssetAndGlobalCheckMenu()
    End Sub

End Class
End Namespace
