' Drives a test-selection dialog for one asset: the user picks a technical class tab, a section
' tab and a test type, then edits that test's setup, test location and pre-test note before
' starting the test or saving. FormInitialize loads the asset's datasets, repairs and filters the
' setup and summary data, checks rights and builds the three selection levels, whose change events
' cascade from class to section to test list. Choosing a test writes its attributes into
' UI.activeSelection.test, loads the class component's selection panel over the shared
' _dsTestSetup dataset and fills the location combo and note box. The buttons compare _dsTestSetup
' against its accepted baseline to decide whether to prompt, save or rebuild, and the _isLoading
' and _inTestLocInitialize flags keep programmatic selection changes from running the user
' handlers.
Imports belmemex.util
Imports belmemex.util.formatting
Imports belmemex.util.selection

Namespace belmemex.assetmanager
Partial Public Class FormTestSelection
    Inherits Global.belmemex.util.BelmemexForm

    ''' <summary>
    ''' Cached result of the AA property; stays Nothing until first read.
    ''' </summary>
    Private _aa As Object
    Private _openFormData As Object
    Private _testSelect As Object
    ''' <summary>
    ''' Attributes of the test picked in ListTestType; processEvent sets it, and LoadTestLocations,
    ''' BtnTestLoc_Click, setForwardingStatus and testButtonClick read its class id or method name,
    ''' so they need a test to have been selected first.
    ''' </summary>
    Private _rightTabAttribs As belmemexTechSummaryAttribs

    ''' <summary>
    ''' The tech summary dataset kept after lockout filtering, reused when the class or section tab
    ''' changes.
    ''' </summary>
    Private _dsTechSummary As DataSet
    ''' <summary>
    ''' Setup rows shared with the loaded test panel; its accepted state is the baseline that
    ''' GetChanges(Modified) compares against in the button handlers.
    ''' </summary>
    Private _dsTestSetup As DataSet
    Private _dsAssetSummary As DataSet
    Private _dsAssetSections As DataSet
    Private _dsPreTestList As DataSet
    Private _dsPreTestDef As DataSet
    Private _assetTestListDS As DataSet
    ''' <summary>
    ''' Set when the pre-test note text is edited on leaving the box; cleared only after editMsg
    ''' reports success.
    ''' </summary>
    Private _preTestUpdate As Boolean

    ''' <summary>
    ''' Both rights default to False and are filled by checkRights during FormInitialize.
    ''' </summary>
    Private _testSetupRight As Boolean = False
    Private _performTestRight As Boolean = False
    ''' <summary>
    ''' True while LoadTestLocations sets the combo's index, so cboTestLocation_SelectedIndexChanged
    ''' does not treat that as a user choice.
    ''' </summary>
    Private _inTestLocInitialize As Boolean

    ' Boolean to determine if the form is loading.
    Private _isLoading As Boolean = True

    'Integer containing the best presentation group based of technical class.
    Private _selectedTechClass As Integer
    Private _selectedSection As Integer
    Private _selectedTestType As Integer

    Private _assetOrgSite As String
    Private _assetUUID As String
    Private _assetName As String = ""
    ''' <summary>
    ''' Written with the combo index by LoadTestLocations and with the chosen item's Tag by the
    ''' combo handler; passed to updateTestSetUpBasedOnForwarding.
    ''' </summary>
    Private _testLocIndex As Integer
    ''' <summary>
    ''' Marks a user change of test location since initialization; passed with _testLocIndex to the
    ''' forwarding update.
    ''' </summary>
    Private _testLocChanged As Boolean
    ''' <summary>
    ''' True when the asset has no recorded test events for the current section and class, other
    ''' than test type 12; Test and Save then apply updateTestSetUpBasedOnForwarding once and clear
    ''' it.
    ''' </summary>
    Private _setForwarding As Boolean
    ''' <summary>
    ''' Set in FormInitialize when getDriveOnAsset returns any row; SetupSectionTab hides drive-only
    ''' sections when it is False.
    ''' </summary>
    Private _assetHasDrive As Boolean = False

#Region "Constructors Area"
    ''' <summary>
    ''' InitializeComponent must run after the base constructor so the designer controls exist
    ''' before FormInitialize touches them.
    ''' </summary>
    Public Sub New(ByRef references As ReferenceObjects)
        MyBase.New(references, True)

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
#End Region

    Public Sub setOpenFormData(ByRef openFormData As Object)
        _openFormData = openFormData
    End Sub

    ''' <summary>
    ''' The setter discards the value, so assignments cannot change the maximum size; the getter
    ''' returns the base value.
    ''' </summary>
    Public Overrides Property MaximumSize() As System.Drawing.Size
        Get
            Return MyBase.MaximumSize
        End Get
        Set(ByVal Value As System.Drawing.Size)
        End Set
    End Property

    Public Property AssetName() As String
        Get
            Return _assetName
        End Get

        Set(ByVal value As String)
            _assetName = value
        End Set
    End Property

    ''' <summary>
    ''' Fetches the "Alert Alarm" component from UI on first use and caches it; a Nothing result is
    ''' fetched again on the next read.
    ''' </summary>
    Private ReadOnly Property AA() As Object
        Get
            If _aa Is Nothing Then
                _aa = UI.getComponentRef("Alert Alarm")
            End If
            Return _aa
        End Get
    End Property

    Public Sub setUiRef(ByRef UI As Object)
        Me.UI = UI
    End Sub


    Public WriteOnly Property asset_UUID As String
        Set(value As String)
            _assetUUID = value
        End Set
    End Property

    Public WriteOnly Property asset_org_site As String
        Set(value As String)
            _assetOrgSite = value
        End Set
    End Property

    ''' <summary>
    ''' Copies the chosen test's section, class, name, type and method call plus the asset keys into
    ''' UI.activeSelection.test, which LoadTestLocations, the temperature conversion and the button
    ''' handlers read afterwards.
    ''' </summary>
    Private Sub setActiveSelection(ByVal right_tab_attribs As belmemexTechSummaryAttribs)
        Me.UI.activeSelection.test.belmemex_as_sect_id = right_tab_attribs.belmemex_as_sect_id
        Me.UI.activeSelection.test.belmemex_as_sect_name = right_tab_attribs.belmemex_as_sect_name
        Me.UI.activeSelection.test.belmemex_class_name = right_tab_attribs.belmemex_class_name
        Me.UI.activeSelection.test.test_name = right_tab_attribs.test_name
        Me.UI.activeSelection.test.test_type_id = right_tab_attribs.test_type_id
        Me.UI.activeSelection.test.testSelectionMethodCall = right_tab_attribs.testSelectionMethodCall
        Me.UI.activeSelection.test.asset_org_site = _assetOrgSite
        Me.UI.activeSelection.test.asset_UUID = _assetUUID


        ' Reloads the asset summary on each selection rather than reusing _dsAssetSummary.
        Me.UI.activeselection.test.assetsummary = PdO.getBelmeMexAssetSummaryList(_assetOrgSite, _assetUUID)

    End Sub
    ''' <summary>
    ''' Expects asset_UUID and asset_org_site to be set before the call, since every data lookup
    ''' here uses them. Any failure in the first Try disables Test, Reset and Save and shows one
    ''' message, but the nameplate and tab setup below still run.
    ''' </summary>
    Public Sub FormInitialize(ByVal tech_summary_dataset As DataSet, ByVal test_setup_dataset As DataSet, Optional ByVal initial_tech_class_to_load As Integer = 1)


        Try

            _preTestUpdate = False
            Dim ds_drive As DataSet
            Dim ob_drive As Object
            ' Assigning the Object result to a DataSet variable relies on late binding; a
            ' non-DataSet result throws and falls into the Catch.
            ob_drive = PdO.getDriveOnAsset(_assetUUID)

            ds_drive = ob_drive
            If ds_drive.Tables(0).Rows.Count > 0 Then _assetHasDrive = True

            ' Must load before checkTestupData, which reads the type 9 summary row from
            ' _dsAssetSummary.
            _dsAssetSummary = PdO.getBelmeMexAssetSummaryList(_assetOrgSite, _assetUUID)

            'Deals with old asset created but has missing coef in current test
            checkTestupData(test_setup_dataset)

            'Deals with lockout components from security
            removeLockoutComponent(tech_summary_dataset)

            'Deals with lockout option in technicquickness
            checkTestSetupLockout(tech_summary_dataset, test_setup_dataset)
            ' The stored references are the datasets as left by the three steps above; because
            ' checkTestupData takes its argument ByRef, the local test_setup_dataset may now be a
            ' freshly reloaded dataset.
            _dsTechSummary = tech_summary_dataset
            _dsTestSetup = test_setup_dataset
            ' Accepting here makes the loaded state the baseline, so later GetChanges(Modified)
            ' only reports the user's edits.
            _dsTestSetup.AcceptChanges()
            ' A separate copy kept as the reset source; ButtonReset_Click restores _dsTestSetup
            ' from it.
            Me.UI.activeSelection.test.test_setup = test_setup_dataset.Copy

            _dsAssetSections = PdO.getBelmeMexSectionsByAssetList(_assetOrgSite, _assetUUID)
            ButtonTest.Enabled = True
            ButtonReset.Enabled = True
            BottonSave.Enabled = True

            ' Builds _dsPreTestDef before any note is shown, because selectNewPreTestNotes takes
            ' the length limit row from it.
            createPreTestListDS()
            _dsPreTestList = getPreTestMsgList()
            ' Rights must be known before the button checks below.
            checkRights()

            _assetTestListDS = PdO.getTestEventsByAssetList(_assetOrgSite, _assetUUID)
            _setForwarding = False
            _testLocChanged = False
            resetAssetTSBtn.Visible = False
            ' Without setup rights, Save is disabled only in the two forwarding modes; with
            ' rights, the reset-to-model button is shown only when the asset row has
            ' lc_model_created equal to "1".
            If _testSetupRight = False Then
                If (UI.ActiveSelection.appMode = AppMode.Forwarding Or UI.ActiveSelection.appMode = AppMode.Forwarding_StationTester) Then
                    BottonSave.Enabled = False
                End If
            Else
                Dim assetInfoDS As DataSet
                Dim ob As Object
                ob = PdO.getAssetsList(_assetOrgSite, _assetUUID)
                assetInfoDS = ob
                If assetInfoDS IsNot Nothing Then
                    If assetInfoDS.Tables(0).Rows.Count > 0 Then
                        If Not assetInfoDS.Tables(0).Rows(0).Item("lc_model_created") Is DBNull.Value Then
                            If assetInfoDS.Tables(0).Rows(0).Item("lc_model_created") = "1" Then
                                resetAssetTSBtn.Visible = True
                            End If
                        End If
                    End If
                End If

            End If


            ' Without perform-test rights, Test is disabled only in Forwarding or Edit mode.
            If Not _performTestRight Then
                If (UI.ActiveSelection.appMode = AppMode.Forwarding Or UI.ActiveSelection.appMode = AppMode.Edit) Then
                    ButtonTest.Enabled = False
                End If
            End If
            ' In station-tester forwarding the Test button is hidden whatever the rights.
            If UI.ActiveSelection.appMode = AppMode.Forwarding_StationTester Then
                ButtonTest.Visible = False
            End If

        Catch ex As Exception

            ' On failure all action buttons are turned off so nothing is saved from a half-built
            ' form; Cancel stays usable.
            ButtonTest.Enabled = False
            ButtonReset.Enabled = False
            BottonSave.Enabled = False
            resetAssetTSBtn.Visible = False
            MessageBox.Show(MultiLang.Translate("There was an error initalizing the form."), MultiLang.Translate("Test Selection"), MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

        ' Kept in its own Try so a nameplate failure does not stop the tab setup below.
        Try
            'Initialize the nameplate.

            loadStatusListView()

        Catch ex As Exception

            MessageBox.Show(MultiLang.Translate("There was an error in displaying the nameplate."), MultiLang.Translate("Test Selection"), MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

        Cursor.Current = Cursors.WaitCursor

        'Setup the tabs at the top of the screen (Tech Class) for selection of type of testing.
        SetupTechClassTab(tech_summary_dataset, _dsAssetSections, initial_tech_class_to_load)

        ' Uses the ActiveAsset values, not the _assetUUID set through the property, for the title.
        _assetName = DisplayFormatter.AssetNameWithId(ActiveAsset.name, ActiveAsset.asset_UUID)
        lblAssetName.Text = _assetName
        ConditionCodeControl1.Initialize(References, References.ActiveAsset, Nothing)
        Cursor.Current = Cursors.AppStarting

    End Sub

    ''' <summary>
    ''' Converts the temperature setup row of the current section and test type (ts_nc_id 16) for
    ''' display when the preference is Celsius; Fahrenheit and any other value leave it unchanged.
    ''' Only the first matching row is touched.
    ''' </summary>
    Private Sub updateTestSetupTemperatureValueBasedOnPreference()
        Dim dr() As DataRow
        dr = _dsTestSetup.Tables("q_belmemex_ts_num_data_by_asset").Select(
            "belmemex_as_sect_id = '" & UI.activeSelection.test.belmemex_as_sect_id &
            "' and test_type_id = '" & UI.activeSelection.test.test_type_id & "' and ts_nc_id ='16'")
        If dr.Length > 0 Then
            Dim dataValue As String
            dataValue = dr(0)("data_value").ToString()
            ' Int truncates the stored preference before CInt, so a fractional value still selects
            ' a case.
            Select Case CInt(Int(UI.SystemPreferences.SystemPrefs(0).SpecialTempDisplay))
                Case syspref.TempUnits.Fahrenheit
                    dr(0)("data_value") = dataValue
                Case syspref.TempUnits.Celcius
                    dr(0)("data_value") = General.ConvertFahrenheitToCelsius(Convert.ToDouble(dataValue)).ToString()
                Case Else
                    dr(0)("data_value") = dataValue
            End Select
        End If
    End Sub

    ''' <summary>
    ''' In StationTester mode both rights are granted; otherwise each is read from the agent rights.
    ''' </summary>
    Private Sub checkRights()
        If UI.activeSelection.appMode <> AppMode.StationTester Then
            _testSetupRight = UI.activeselection.agentrights.checkRights(agentRightsEnum.testSetupEdit)
            _performTestRight = UI.activeselection.agentrights.checkRights(agentRightsEnum.performTest)
        Else
            _testSetupRight = True
            _performTestRight = True
        End If

    End Sub


    ''' <summary>
    ''' Deletes every tech summary row whose belmemex_tech_class_id equals the componentname of the
    ''' first lockout row; further lockout rows are not read.
    ''' </summary>
    Friend Sub removeLockoutComponent(ByRef tech_summary_dataset As DataSet)

        If UI.activeSelection.AppSecurity.Tables.Contains("lockout_ComponentName") Then

            Dim dr_lockSections As DataRow()
            dr_lockSections = UI.activeSelection.AppSecurity.Tables("lockout_ComponentName").Select()
            If dr_lockSections.Length > 0 Then
                Dim dr_deletes() As DataRow
                ' The componentname value is inserted unquoted, so the filter is a numeric
                ' comparison.
                dr_deletes = tech_summary_dataset.Tables("q_belmemex_tech_summary_by_asset_id").Select("belmemex_tech_class_id = " & dr_lockSections(0)("componentname"))
                Dim dr As DataRow
                For Each dr In dr_deletes
                    dr.Delete()
                Next

            End If
            ' Accepting the deletes removes those rows from the table, so later Select calls and
            ' the class tabs no longer see them.
            tech_summary_dataset.AcceptChanges()
        End If
    End Sub

    ''' <summary>
    ''' When any ts_nc_id 8 row lacks a value, rewrites the ts_nc_id 8, 21 and 12 rows from the
    ''' asset's type 9 summary value, saves the setup through editAssetTestSetupDataset and reloads
    ''' it from the database. When every ts_nc_id 8 row has a value, nothing changes.
    ''' </summary>
    Private Sub checkTestupData(ByRef test_setup_dataset As DataSet)

        Dim dr() As DataRow
        Dim dRow As DataRow
        'Phase configuration record found without its value (0 is phase to ground)
        dr = test_setup_dataset.Tables(0).Select("ts_nc_id = 8")
        Dim showAllCoef = True
        For Each dRow In dr
            ' If any ts_nc_id = 8 row has no value, the correction block below runs.
            If IsDBNull(dRow("data_value")) Then
                showAllCoef = False
            End If
        Next

        If showAllCoef = False Then
            Dim dr_pow_sum() As DataRow = _dsAssetSummary.Tables(0).Select("belmemex_as_nc_type_id = 9")
            Dim teardownValue As Integer
            Dim currentControlType As Integer
            Dim missingCurrent As Integer


            ' Needs at least one summary row with belmemex_as_nc_type_id = 9. For example, a value
            ' of 1500 gives 2 and 100, while 1000 or less gives 1 and 1. The missing-current value
            ' is always 0.
            If dr_pow_sum(0)("data_value") > 1000 Then
                teardownValue = 2
                currentControlType = 100
                missingCurrent = 0
            Else
                teardownValue = 1
                currentControlType = 1
                missingCurrent = 0
            End If

            ' All ts_nc_id 8 rows get the new value, including ones that already had a value.
            dr = test_setup_dataset.Tables(0).Select("ts_nc_id = 8")
            For Each dRow In dr
                dRow("data_value") = teardownValue
            Next

            'correct current control type on assets
            dr = test_setup_dataset.Tables(0).Select("ts_nc_id = 21")
            For Each dRow In dr
                dRow("data_value") = currentControlType
            Next

            'correct missing current
            dr = test_setup_dataset.Tables(0).Select("ts_nc_id = 12")
            For Each dRow In dr
                dRow("data_value") = missingCurrent
                Debug.WriteLine("checkTestupData: MissingCurrent: " & missingCurrent)
            Next

            ' The corrected rows are persisted before the tables are cleared, so the reload below
            ' returns them.
            PdO.editAssetTestSetupDataset(test_setup_dataset, UI.activeSelection.site.site_code)

            ' Clearing empties the dataset object the caller passed in, before the variable is
            ' pointed at the reloaded one.
            test_setup_dataset.Tables.Clear()

            ' Because the parameter is ByRef, this new dataset replaces the caller's variable,
            ' which FormInitialize then stores in _dsTestSetup.
            test_setup_dataset = PdO.getTestSetupDatasetByAsset(_assetOrgSite, _assetUUID)

            test_setup_dataset.AcceptChanges()


        End If
    End Sub

    ''' <summary>
    ''' Lets each tech class component that UI can resolve apply its own lockout rules to the setup
    ''' dataset; classes with no component are skipped.
    ''' </summary>
    Private Sub checkTestSetupLockout(ByRef tech_summary_dataset As DataSet, ByRef test_setup_dataset As DataSet)


        Dim pdmatechAttrs As belmemexTechSummaryAttribs
        Dim al As ArrayList = loadTechTypeArray(tech_summary_dataset)
        Dim i As Integer
        Dim loadingObject As Object

        For i = 0 To al.Count - 1
            pdmatechAttrs = al(i)

            loadingObject = UI.getComponentRef(pdmatechAttrs.belmemex_tech_class_id)
            If loadingObject IsNot Nothing Then
                ' The method is found by name through late binding on the component object.
                loadingObject.methodInterface("checkTestSetupLockout", test_setup_dataset)
            End If

        Next


    End Sub

    ''' <summary>
    ''' Builds one tab per tech class that UI can resolve, selects the requested class if present,
    ''' then builds sections and tests. _selectedTechClass starts from the first group even if that
    ''' class gets no tab, and is replaced when initial_tech_class_id matches.
    ''' </summary>
    Private Sub SetupTechClassTab(ByRef tech_summary_dataset As DataSet, ByRef asset_section_dataset As DataSet, Optional ByVal initial_tech_class_id As Integer = 1)


        Dim pdmatechAttrs As belmemexTechSummaryAttribs
        Dim tabPage As TabPage

        Dim al As ArrayList = loadTechTypeArray(tech_summary_dataset)

        Cursor.Current = Cursors.WaitCursor

        'Set the selected technicl class user control to show 
        _selectedTechClass = al(0).belmemex_tech_class_id

        TabTechClass.TabPages.Clear()
        Dim i As Integer
        Dim loadingObject As Object

        ' Example: groups for classes 1, 2 and 3 with no component for 2 and initial id 3 give two
        ' tabs, with the second selected and _selectedTechClass 3.
        For i = 0 To al.Count - 1
            pdmatechAttrs = al(i)

            loadingObject = UI.getComponentRef(pdmatechAttrs.belmemex_tech_class_id)

            If loadingObject IsNot Nothing Then
                tabPage = New TabPage
                tabPage.Text = pdmatechAttrs.belmemex_class_name
                tabPage.Tag = pdmatechAttrs.belmemex_tech_class_id
                TabTechClass.TabPages.Add(tabPage)

                If pdmatechAttrs.belmemex_tech_class_id = initial_tech_class_id Then

                    ' _isLoading is still True here, so the tab change event does not rebuild
                    ' sections and tests a second time.
                    TabTechClass.SelectedIndex = TabTechClass.TabPages.Count - 1

                    'Store the selected test class.
                    _selectedTechClass = initial_tech_class_id
                End If
            End If
        Next

        ' Passes _selectedTechClass ByRef; SetupSectionTab does not assign it.
        SetupSectionTab(tech_summary_dataset, asset_section_dataset, _assetHasDrive, _selectedTechClass)
        SetupTestList(tech_summary_dataset)

        ' Clearing the flag before setting index 0 lets ListTestType_SelectedIndexChanged run,
        ' which calls processEvent and loads the test panel; the list needs at least one entry for
        ' index 0 to be valid.
        _isLoading = False
        ListTestType.SelectedIndex = 0

        Cursor.Current = Cursors.AppStarting

    End Sub

    ''' <summary>
    ''' Fills ListTestType with the tests of the current section and class whose
    ''' testSelectionButtonSelected is "true" in any letter case and that pass
    ''' ShouldTestBeAddedToList. _selectedTestType comes from the first returned test even when that
    ''' test is filtered out.
    ''' </summary>
    Private Sub SetupTestList(ByRef tech_summary_dataset As DataSet)
        Dim BTQ As New QueryTestTech
        Dim al As ArrayList = BTQ.get_test_name_List(tech_summary_dataset, _selectedSection, _selectedTechClass, Me.UI)

        Dim ta As belmemexTechSummaryAttribs

        'Set the first test type button selected.
        _selectedTestType = al(0).Test_Type_id

        ' Clearing the items removes the selection, so the caller's later SelectedIndex = 0 counts
        ' as a change and raises SelectedIndexChanged.
        ListTestType.Items.Clear()
        ListTestType.DisplayMember = "Text"
        Dim i As Integer
        For i = 0 To al.Count - 1
            ta = al(i)

            With ta
                If .testSelectionButtonSelected.ToLower = "true" Then
                    If ShouldTestBeAddedToList(ta) Then
                        ' Each item carries the full attributes as Tag; processEvent reads them
                        ' back through SelectedItem.Tag. The leading space is part of the shown
                        ' text.
                        ListTestType.Items.Add(New ListItem(ta, " " & ta.test_name))
                    End If
                End If
            End With
        Next

    End Sub

    ''' <summary>
    ''' Only test type 23 is conditional; it is listed when both component access 6 and
    ''' station-tester mode hold. Every other type returns True.
    ''' </summary>
    Private Function ShouldTestBeAddedToList(ByVal test_summary_attributes As belmemexTechSummaryAttribs) As Boolean
        If test_summary_attributes.test_type_id = 23 Then
            ' Skip the PE test type if attempting to display the tab when not connected to the shell/database.
            If (UI.checkcomponentaccess(6) And UI.isStationTester) Then
                Return True
            Else
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Lists the section groups for the given class, adding a tab only for sections not marked
    ''' driveEnabled or, when the asset has a drive, for all of them. _selectedSection ends as the
    ''' first visible tab's id.
    ''' </summary>
    Private Sub SetupSectionTab(ByRef tech_summary_dataset As DataSet, ByRef asset_sections_dataset As DataSet, ByVal asset_has_drive As Boolean, ByRef tech_class_id As Integer)

        Dim Bql As New QueryTestTech
        Dim al As ArrayList

        al = Bql.get_belmemex_as_sect_name_Groups(tech_summary_dataset, asset_sections_dataset, tech_class_id)


        Cursor.Current = Cursors.WaitCursor


        'Get the first test name, just to get started.
        _selectedSection = al(0).belmemex_as_sect_id

        TabSection.TabPages.Clear()

        For i = 0 To al.Count - 1
            Dim ta As belmemexTechSummaryAttribs
            ta = al(i)

            With ta
                ' Example: groups A (drive-only) and B on an asset without a drive give one tab B,
                ' and _selectedSection becomes B's id instead of A's.
                If .driveEnabled = False OrElse asset_has_drive = True Then
                    Dim tabPage As New TabPage
                    tabPage.Text = .belmemex_as_sect_name
                    tabPage.Tag = .belmemex_as_sect_id
                    TabSection.TabPages.Add(tabPage)
                End If
            End With
        Next

        ' If no tab is added, _selectedSection keeps the first group's id.
        If TabSection.TabPages.Count > 0 Then
            _selectedSection = TabSection.TabPages(0).Tag
        End If

        Cursor.Current = Cursors.AppStarting

    End Sub

    ''' <summary>
    ''' Adds a nameplate panel built from a fresh asset summary and docks it to fill PanelNP; each
    ''' call adds another panel without removing earlier ones.
    ''' </summary>
    Private Sub loadStatusListView()
        Dim ds As DataSet
        ds = PdO.getBelmeMexAssetSummaryList(_assetOrgSite, _assetUUID)
        Dim asset_np As Panel = Spreads.CreateNamePlatePanel(UI, ds, True, True, True, Nothing, True, Nothing)
        PanelNP.Controls.Add(asset_np)
        asset_np.Dock = DockStyle.Fill
    End Sub

    ''' <summary>
    ''' Returns the tech class groups found in the summary; SetupTechClassTab and
    ''' checkTestSetupLockout both index into this list.
    ''' </summary>
    Private Function loadTechTypeArray(ByRef tech_summary_datset As DataSet) As ArrayList
        Dim htq As New QueryTestTech
        Dim al As ArrayList
        al = htq.get_belmemex_tech_Groups(tech_summary_datset)

        Return al
    End Function

    ''' <summary>
    ''' Asks the class component for a new selection panel, shows its PanelMain as the only control
    ''' in PanelForms and initializes it with the shared _dsTestSetup, so edits made in the panel
    ''' land in the dataset the buttons check.
    ''' </summary>
    Private Sub setTestPanel(ByRef tech_type__id As Integer)
        Dim tclass As Object

        tclass = UI.getComponentRef(tech_type__id)
        ' Throws when UI has no component for the id, since the result is used without a Nothing
        ' check.
        _testSelect = tclass.testSelection()

        PanelForms.Controls.Clear()
        PanelForms.Controls.Add(_testSelect.PanelMain)
        _testSelect.forminitialize(Me.UI, _dsTestSetup)
        ' Runs after the panel is initialized, using the test type and section that
        ' setActiveSelection already wrote.
        LoadTestLocations()

    End Sub

    ''' <summary>
    ''' Order matters: the active selection must be set before the note and panel steps, because
    ''' both read the type and section from UI.activeSelection.test.
    ''' </summary>
    Private Sub processEvent(ByVal sender As Object)

        ' sender is ListTestType, so the selected item is a ListItem whose Tag holds the test
        ' attributes.
        _rightTabAttribs = sender.SelectedItem.Tag
        _selectedTechClass = _rightTabAttribs.belmemex_tech_class_id
        Dim testTypeId As Integer
        testTypeId = _rightTabAttribs.test_type_id

        setActiveSelection(_rightTabAttribs)
        selectNewPreTestNotes(testTypeId)
        setTestPanel(_selectedTechClass)
    End Sub

    ''' <summary>
    ''' Marks the selection as an asset node and calls the chosen test's method name on the class
    ''' component with an empty argument, then closes this form.
    ''' </summary>
    Private Sub testButtonClick()
        Dim Tclass As Object

        Tclass = UI.getComponentRef(_selectedTechClass)
        Me.UI.activeSelection.nodetype = "asset"
        Tclass.methodInterface(_rightTabAttribs.testSelectionMethodCall, New Object)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Flow: stop if the panel rejects the setup; if there are edits, warn or offer to save; if
    ''' there is a note edit, offer to save it; then hide, start the test and close.
    ''' </summary>
    Private Sub ButtonTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonTest.Click
        If _testSelect.IsTestValid = False Then
            Exit Sub
        End If

        Dim dsChanges As DataSet
        ' Only modified rows count; rows added or deleted in the panel do not trigger the save
        ' prompt.
        dsChanges = _dsTestSetup.GetChanges(DataRowState.Modified)

        Dim blnSave As Boolean

        If Not dsChanges Is Nothing Then
            ' Without setup rights the user is told the edits are dropped, and no forwarding
            ' update or conversion runs.
            If Not _testSetupRight Then
                MessageBox.Show(MultiLang.Translate("Test setup will not be saved"), MultiLang.Translate("Rights Notification"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                'Make sure the test isn't changed and keeps its teardown type option
                'The type of test doesnt get updated when forwarded but rather grabs its information from the controller model it is attached to

                'We need to allow total edit permission on these test types (Utility)
                If UI.activeselection.test.test_type_id <> 22 And UI.activeselection.test.test_type_id <> 12 And UI.activeselection.test.test_type_id <> 24 Then
                    ' Applies the forwarding-based setup update at most once per selection, then
                    ' clears the flag.
                    If _setForwarding = True Then

                        _testSelect.updateTestSetUpBasedOnForwarding(_testLocChanged, _testLocIndex)
                        _setForwarding = False

                    End If
                End If
                blnSave = MessageBox.Show(MultiLang.Translate("Do you want to save test setup settings?"), MultiLang.Translate("Test Selection"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes

                If blnSave = True Then

                    SaveTestSetup()

                Else
                    ' When the user declines to save, the temperature row is converted for display
                    ' per the preference before the test starts.
                    updateTestSetupTemperatureValueBasedOnPreference()
                End If
            End If

        End If
        If _preTestUpdate = True Then
            Dim blnSaveNotes As Boolean
            blnSaveNotes = MessageBox.Show(MultiLang.Translate("Do you want to save the Pretest Message changes?"), MultiLang.Translate("Pretest Message"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes

            If blnSaveNotes = True Then
                updatePreTestNotes()
            End If
        End If

        Cursor.Current = Cursors.WaitCursor

        ' The form is hidden first and closed by testButtonClick after the test method returns.
        Me.Hide()
        testButtonClick()
        Cursor.Current = Cursors.AppStarting

    End Sub

    ''' <summary>
    ''' Offers to save edited setup only when the user has setup rights; without them, edits are
    ''' dropped silently. The form closes either way.
    ''' </summary>
    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Dim dsChanges As DataSet
        Dim blnSave As Boolean

        dsChanges = _dsTestSetup.GetChanges(DataRowState.Modified)

        If Not dsChanges Is Nothing Then
            If _testSetupRight Then
                blnSave = MessageBox.Show(MultiLang.Translate("Do you want to save test setup settings?"), MultiLang.Translate("Test Selection"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes

                If blnSave = True Then SaveTestSetup()

            End If
        End If

        Me.Close()

    End Sub

    ''' <summary>
    ''' Opens the location picker dialog on the shared setup dataset for the current test, then
    ''' rebuilds the combo so a location chosen in the dialog is shown. Needs a selected test, since
    ''' it reads _rightTabAttribs.
    ''' </summary>
    Private Sub BtnTestLoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnTestLoc.Click
        Try
            Dim FormTestLocationSelect As New FormTestLocSelection
            FormTestLocationSelect.formInitialize(_dsTestSetup, UI.ActiveSelection.test.test_type_id, UI.ActiveSelection.test.belmemex_as_sect_id, _rightTabAttribs.belmemex_tech_class_id, UI.activeselection.asset.drive_on_asset, UI.activeselection.asset.excite_type, False, -1, False)
            FormTestLocationSelect.ShowDialog()
            LoadTestLocations()
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Error showing test location picture"), MultiLang.Translate("Test Location Selection"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Saves without asking and without checking rights. The forwarding update is wrapped so its
    ''' failure is only logged and the save still runs.
    ''' </summary>
    Private Sub BottonSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BottonSave.Click

        Try
            ' Test types 22, 12 and 24 never get the forwarding-based update, matching
            ' ButtonTest_Click.
            If UI.activeselection.test.test_type_id <> 22 And UI.activeselection.test.test_type_id <> 12 And UI.activeselection.test.test_type_id <> 24 Then
                If _setForwarding = True Then

                    _testSelect.updateTestSetUpBasedOnForwarding(_testLocChanged, _testLocIndex)
                    _setForwarding = False
                End If
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try

        ' Both saves run on each click; updatePreTestNotes does nothing unless a note edit is
        ' pending.
        SaveTestSetup()
        updatePreTestNotes()
        ' For test type 16 on assets whose type id is neither 4 nor 8, the panel is also asked to
        ' save its own setup.
        If ((Not ActiveAsset.belmemex_as_type_id = "4" And Not ActiveAsset.belmemex_as_type_id = "8") And UI.activeselection.test.test_type_id = "16") Then
            ' GetMethod finds only a public method with this exact name, so the call is made only
            ' when the panel's type exposes one.
            If Not _testSelect.GetType.GetMethod("MethodInterface") Is Nothing Then
                _testSelect.MethodInterface("SaveTestSetup")
            End If

        End If
    End Sub

    ''' <summary>
    ''' With no modified rows it does nothing. Otherwise it restores _dsTestSetup from the copy kept
    ''' in FormInitialize and builds a new selection panel on it, since the old panel still points
    ''' at the discarded dataset.
    ''' </summary>
    Private Sub ButtonReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonReset.Click

        Dim dsChanges As DataSet

        dsChanges = _dsTestSetup.GetChanges(DataRowState.Modified)
        If dsChanges Is Nothing Then
            'There are no changes, just exit.
        Else

            Try

                'Reset the dataset.
                _dsTestSetup = UI.activeSelection.test.test_setup.copy
                ' Accepting the restored copy makes it the new baseline, so GetChanges reports
                ' nothing until the user edits again.
                _dsTestSetup.AcceptChanges()


                'Reset the test panel.
                Dim tclass As Object
                Dim frm As Object

                tclass = UI.getComponentRef(_selectedTechClass)

                'Populate the test panel.
                frm = tclass.testSelection()
                _testSelect = frm
                PanelForms.Controls.Clear()
                PanelForms.Controls.Add(frm.PanelMain)
                frm.forminitialize(Me.UI, _dsTestSetup)

                LoadTestLocations()
            Catch ex As Exception
                MessageBox.Show(ex.Message, MultiLang.Translate("Test Selection - Reset"), MessageBoxButtons.OK, MessageBoxIcon.Error)

            End Try
        End If
    End Sub


    ''' <summary>
    ''' Fills the location combo for the current test type and section: finds the test's current
    ''' location item, then the location for this section, drive flag, class and excite type, then
    ''' that location's displayed items in ordering_seq order, and selects the current item.
    ''' </summary>
    Private Sub LoadTestLocations()

        Dim dr() As DataRow

        Dim combo_seq As Integer
        Dim combo_name As String
        Dim test_loc_item_id_to_display As Integer
        Dim test_loc_item_id As String
        Dim test_loc_id As Integer
        Dim i As Integer
        Dim cboCombo As ComboBox
        Dim hasDrive As Integer = 0
        Dim excite As Integer = 0
        Dim type_id As Integer
        Dim sect_id As Integer
        Dim tech_id As Integer
        type_id = UI.activeSelection.test.test_type_id
        sect_id = UI.activeSelection.test.belmemex_as_sect_id
        hasDrive = UI.activeSelection.asset.drive_on_asset
        excite = UI.activeselection.asset.excite_type
        tech_id = _rightTabAttribs.belmemex_tech_class_id
        ' When no setup row links this test to a location, the combo, picture button and note box
        ' are hidden.
        dr = _dsTestSetup.Tables("q_belmemex_ts_test_locations_by_asset_id").Select("test_type_id = '" & (type_id) & "' and belmemex_as_sect_id = '" & (sect_id) & "'")

        If dr.Length = 0 Then
            'All test have test locations so, this is an error condition.
            cboTestLocation.Visible = False
            BtnTestLoc.Visible = False
            rtbPreTestNotes.Visible = False

        Else
            cboTestLocation.Visible = True
            BtnTestLoc.Visible = True
            rtbPreTestNotes.Visible = True


            'Get the current test location id for this test.
            test_loc_item_id_to_display = dr(0)("test_loc_item_id")

            ' Expects at least one matching location row; an empty result makes dr(0) throw.
            dr = _dsTestSetup.Tables("q_belmemex_test_locations_by_asset_id").Select("belmemex_as_sect_id = '" & (sect_id) & "' and has_drive='" & (hasDrive) & "' and belmemex_tech_class_id=" & (tech_id) & " and excite_type=" & excite)
            test_loc_id = dr(0)("test_loc_id")

            'Get all of the available test locations for this test type.
            dr = _dsTestSetup.Tables("q_belmemex_test_loc_items_by_location").Select("display = 1 and test_loc_id=" & (test_loc_id), "ordering_seq asc")

            cboTestLocation.Items.Clear()
            cboTestLocation.DisplayMember = "Text"

            Dim combo_index As Integer = 0
            ' Each ComboBox object here only carries Text and Tag; DisplayMember "Text" shows its
            ' Text in cboTestLocation.
            For i = 0 To dr.Length - 1
                cboCombo = New ComboBox

                combo_seq = dr(i)("ordering_seq")

                combo_name = dr(i)("name")
                test_loc_item_id = dr(i)("test_loc_item_id")

                ' When no item matches the current id, combo_index stays 0 and the first item is
                ' shown.
                If test_loc_item_id = test_loc_item_id_to_display Then
                    combo_index = i
                End If

                ' Negative sequences show the bare name; one-digit ones get two spaces before the
                ' dash so they align with two-digit ones. Example: seq 3 gives "3  - Name" and seq
                ' 12 gives "12 - Name".
                If combo_seq < 0 Then
                ElseIf combo_seq < 10 Then
                    combo_name = combo_seq & "  - " & combo_name
                Else
                    combo_name = combo_seq & " - " & combo_name
                End If

                cboCombo.Text = combo_name
                cboCombo.Tag = test_loc_item_id

                cboTestLocation.Items.Add(cboCombo)
            Next
            ' The flag stops the index change below from being written back to the dataset as a
            ' user choice.
            _inTestLocInitialize = True
            cboTestLocation.SelectedIndex = combo_index
            _inTestLocInitialize = False
            ' Stores the combo index of the current item.
            _testLocIndex = combo_index
        End If

    End Sub

    ''' <summary>
    ''' Points the test's location row at the location item the user picked and marks the location
    ''' as changed; the edit makes the row Modified, so the save prompts see it.
    ''' </summary>
    Private Sub cboTestLocation_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTestLocation.SelectedIndexChanged

        Dim test_type_id As Integer
        Dim sect_id As Integer
        Dim row As Integer
        Dim newRow As Integer
        Dim dr() As DataRow

        ' Ignores index changes made by LoadTestLocations.
        If _inTestLocInitialize = True Then Exit Sub

        'Get the test location row that is to be changed.
        test_type_id = UI.ActiveSelection.test.test_type_id
        sect_id = UI.ActiveSelection.test.belmemex_as_sect_id
        dr = _dsTestSetup.Tables("q_belmemex_ts_test_locations_by_asset_id").Select("test_type_id = '" & (test_type_id) & "' and belmemex_as_sect_id = '" & (sect_id) & "'")

        'Get the new test location item that we want to have.
        row = cboTestLocation.SelectedIndex
        ' Tag holds the test_loc_item_id set in LoadTestLocations, not the combo index.
        newRow = cboTestLocation.Items.Item(row).tag

        'Change the row so that it references the new test location item.
        dr(0)("test_loc_item_id") = newRow
        ' Here the stored value is the item id, not the combo index that LoadTestLocations stores.
        _testLocIndex = newRow
        _testLocChanged = True

    End Sub

    Private Sub TabTechClass_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabTechClass.SelectedIndexChanged
        'This event get fired by form initialization.

        If _isLoading = False Then

            ' The handler also fires while tabs are built during loading; the _isLoading check
            ' skips that case.
            _selectedTechClass = TabTechClass.SelectedTab.Tag
            ' Raising the flag during the section rebuild keeps TabSection_SelectedIndexChanged
            ' from building the test list while tabs are cleared and added; the list is then built
            ' once below.
            _isLoading = True
            SetupSectionTab(_dsTechSummary, _dsAssetSections, _assetHasDrive, _selectedTechClass)
            _isLoading = False
            SetupTestList(_dsTechSummary)
            ListTestType.SelectedIndex = 0
        End If

    End Sub

    ''' <summary>
    ''' A new section rebuilds the test list for the current class and selects the first test, which
    ''' reloads the test panel.
    ''' </summary>
    Private Sub TabSection_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabSection.SelectedIndexChanged

        If _isLoading = False Then
            _selectedSection = TabSection.SelectedTab.Tag
            SetupTestList(_dsTechSummary)
            ListTestType.SelectedIndex = 0
        End If

    End Sub

    ''' <summary>
    ''' Any failure while loading the chosen test, including an empty list or unknown component, is
    ''' shown as one message.
    ''' </summary>
    Private Sub ListTestType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListTestType.SelectedIndexChanged
        Try
            processEvent(sender)
            setForwardingStatus()
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("There was an error setting up for selected test."), MultiLang.Translate("Test Selection"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Sets _setForwarding to True only when the asset's test events hold no row for the current
    ''' section and class with a test type other than 12.
    ''' </summary>
    Private Sub setForwardingStatus()
        Dim assetTests() As DataRow
        ' The ids are inserted unquoted, so the filter compares them as numbers.
        assetTests = _assetTestListDS.Tables(0).Select("belmemex_as_sect_id=" & UI.activeSelection.test.belmemex_as_sect_id & " and belmemex_tech_class_id=" & _rightTabAttribs.belmemex_tech_class_id & " and test_type_id<>12")
        If assetTests.Length > 0 Then
            _setForwarding = False
            Exit Sub
        End If
        _setForwarding = True

    End Sub

    ''' <summary>
    ''' Skipped during loading, when the tab controls are still being filled.
    ''' </summary>
    Private Sub FormTestSelection_OnResize(sender As Object, e As EventArgs) Handles Me.SizeChanged
        If _isLoading = False Then
            resizeTabs()
        End If
    End Sub

    ''' <summary>
    ''' Stretches the class tabs to the panel's right edge and the section tabs to its bottom, and
    ''' sizes the test list to the same width and height.
    ''' </summary>
    Private Sub resizeTabs()
        TabTechClass.Width = pnlSelection.Width - TabTechClass.Left
        TabSection.Height = pnlSelection.Height - TabSection.Top
        ListTestType.Width = TabTechClass.Width
        ListTestType.Height = TabSection.Height

    End Sub

    ''' <summary>
    ''' Fills _dsPreTestDef with the pre-test note's in-memory definitions: title is required with length 1 to 50,
    ''' and data_value is optional up to 1000.
    ''' </summary>
    Private Sub createPreTestListDS()
        'AssetMsg, title, data_value
        _dsPreTestDef = New DataSet

        Dim defDT As DataTable
        Dim msgNewRow As DataRow

        'create the data_definition table
        defDT = New DataTable("data_definition")
        ' The third argument is an empty expression, so these are plain data columns, not computed
        ' ones.
        defDT.Columns.Add(New DataColumn("data_definition_id", Type.GetType("System.String"), ""))
        defDT.Columns.Add(New DataColumn("item_name", Type.GetType("System.String"), ""))

        msgNewRow = defDT.NewRow()
        msgNewRow.Item("data_definition_id") = "0"
        msgNewRow.Item("item_name") = "AssetMsg"
        defDT.Rows.Add(msgNewRow)
        _dsPreTestDef.Tables.Add(defDT)

        'create the msg table
        defDT = New DataTable("msg")
        defDT.Columns.Add(New DataColumn("name", Type.GetType("System.String"), ""))
        defDT.Columns.Add(New DataColumn("column", Type.GetType("System.String"), ""))
        defDT.Columns.Add(New DataColumn("display", Type.GetType("System.String"), ""))
        defDT.Columns.Add(New DataColumn("usage", Type.GetType("System.String"), ""))
        defDT.Columns.Add(New DataColumn("required", Type.GetType("System.String"), ""))
        defDT.Columns.Add(New DataColumn("isupdateable", Type.GetType("System.String"), ""))
        defDT.Columns.Add(New DataColumn("iskey", Type.GetType("System.String"), ""))
        defDT.Columns.Add(New DataColumn("min", Type.GetType("System.String"), ""))
        defDT.Columns.Add(New DataColumn("max", Type.GetType("System.String"), ""))
        defDT.Columns.Add(New DataColumn("data_definition_id", Type.GetType("System.String"), ""))

        msgNewRow = defDT.NewRow()
        msgNewRow.Item("name") = "title"
        msgNewRow.Item("column") = "title"
        msgNewRow.Item("display") = "title"
        msgNewRow.Item("usage") = "2"
        msgNewRow.Item("required") = "true"
        msgNewRow.Item("isupdateable") = "false"
        msgNewRow.Item("iskey") = ""
        msgNewRow.Item("min") = "1"
        msgNewRow.Item("max") = "50"
        msgNewRow.Item("data_definition_id") = "0"
        defDT.Rows.Add(msgNewRow)

        msgNewRow = defDT.NewRow()
        msgNewRow.Item("name") = "data_value"
        msgNewRow.Item("column") = "data_value"
        msgNewRow.Item("display") = "data_value"
        msgNewRow.Item("usage") = "2"
        msgNewRow.Item("required") = "false"
        msgNewRow.Item("isupdateable") = "false"
        msgNewRow.Item("iskey") = ""
        msgNewRow.Item("min") = ""
        msgNewRow.Item("max") = "1000"
        msgNewRow.Item("data_definition_id") = "0"
        defDT.Rows.Add(msgNewRow)

        _dsPreTestDef.Tables.Add(defDT)
        ' Accepting leaves these rows Unchanged, so they are never reported as edits.
        _dsPreTestDef.AcceptChanges()

    End Sub


    ''' <summary>
    ''' Builds a note template in a local dataset: one message row with a translated title and empty
    ''' text and one asset link row for this asset, both accepted as Unchanged.
    ''' </summary>
    Private Sub createPreTestDefDS()
        Dim ds As DataSet = PdO.getMsgTemplate(1, 8)
        Dim dr As DataRow

        'AssetMsg, title, data_value
        'create the message table
        dr = ds.Tables("q_belmemex_msg_tmp").NewRow()
        dr.Item("msg_class_id") = 1
        dr.Item("msg_type_id") = 8
        dr.Item("org_agent_site") = ""
        dr.Item("agent_uuid") = System.Guid.Empty.ToString()
        dr.Item("title") = MultiLang.Translate("Pretest Note")
        dr.Item("last_upd_db_site") = ""
        dr.Item("last_upd_db_id") = "1"
        dr.Item("rstat_type_code") = "1"
        dr.Item("lc_isPending") = "0"
        dr.Item("data_value") = ""

        ds.Tables("q_belmemex_msg_tmp").Rows.Add(dr)

        'create the asset table
        dr = ds.Tables("q_belmemex_asset_msg_tmp").NewRow()
        dr.Item("asset_org_site") = _assetOrgSite
        dr.Item("asset_UUID") = _assetUUID
        dr.Item("last_upd_db_site") = ""
        dr.Item("last_upd_db_id") = "1"
        dr.Item("rstat_type_code") = "1"
        dr.Item("lc_isPending") = "0"
        ds.Tables("q_belmemex_asset_msg_tmp").Rows.Add(dr)

        ds.AcceptChanges()
    End Sub


    ''' <summary>
    ''' Creates and stores an asset pre-test message whose text comes from the list entry for the
    ''' given test type; when the list has no entry for that type, nothing is stored and a debug
    ''' line is written. selectNewPreTestNotes calls it when the asset has no note for the type yet.
    ''' </summary>
    Private Sub createPreTestMsg(Optional ByVal test_type_id As String = "17")
        Dim dsDef As DataSet
        Dim dsList As DataSet = PdO.getBelmeMexPreTestMsgList()
        'AssetMsg, title, data_value
        Dim newDR As DataRow

        Dim dr() As DataRow


        '***** Hard coded values that need to be changed to the default/pre-seleted site code 
        ' the user can export a private default data_value, then create a pre-selected which would use a string of the users data_value
        ' unless the user alters the message then a copy is given to the user.

        Dim org_Agent_Site As String
        ' The creation time is converted to UTC and written in the sortable "s" pattern, which
        ' carries no offset.
        Dim gmt As DateTime = DateTime.Now
        gmt = gmt.ToUniversalTime
        Dim created As String = gmt.ToString("s")

        org_Agent_Site = UI.ActiveSelection.agent.agent_org_site

        dsDef = PdO.getMsgTemplate("1", "8")
        'AssetMsg, title, data_value
        'create the message table
        newDR = dsDef.Tables("q_belmemex_msg_tmp").NewRow()
        newDR.Item("msg_class_id") = "1"
        newDR.Item("msg_type_id") = "8"
        newDR.Item("org_agent_site") = "000003F0066FD34F"
        newDR.Item("agent_uuid") =
            System.Guid.Empty.ToString()
        newDR.Item("title") = MultiLang.Translate("Pre-Test Note")
        newDR.Item("gmt_created") = created
        newDR.Item("lc_ispending") = "0"

        ' Only the first list row for the type supplies the message text.
        dr = dsList.Tables("q_belmemex_pre_test_msg_list").Select("test_type_id='" & test_type_id & "'")
        If dr.Length > 0 Then
            newDR.Item("data_value") = dr(0).Item("message")
            dsDef.Tables("q_belmemex_msg_tmp").Rows.Add(newDR)

            'create the asset table
            newDR = dsDef.Tables("q_belmemex_asset_msg_tmp").NewRow()
            newDR.Item("asset_org_site") = _assetOrgSite
            newDR.Item("asset_UUID") = _assetUUID
            newDR.Item("rstat_type_code") = 1
            newDR.Item("lc_ispending") = 0
            dsDef.Tables("q_belmemex_asset_msg_tmp").Rows.Add(newDR)

            ' Needs the template to contain a q_belmemex_msg_chr_tmp row. Its data_value is the key
            ' that selectNewPreTestNotes searches on.
            newDR = dsDef.Tables("q_belmemex_msg_chr_tmp").Rows(0)
            ' Writing the test type here is what lets the next lookup in selectNewPreTestNotes
            ' find the new message.
            newDR.Item("rstat_type_code") = 1
            newDR.Item("data_value") = test_type_id
            newDR.Item("lc_ispending") = 0
            dsDef.AcceptChanges()
            Dim _ds As New DataSet

            ' Accepting changes first leaves the new rows Unchanged before they are handed to
            ' CreateAssetMsg.
            PdO.CreateAssetMsg(dsDef, _ds, UI.ActiveSelection.site.site_code)

        Else
            Debug.WriteLine(String.Format("Looking to create a pretest message for testTypeId: {0} but it found no rows in createPreTestMsg. Exiting the method...", test_type_id))
        End If

    End Sub

    ''' <summary>
    ''' Sends the edited note list through editMsg only when an edit is pending, and clears the
    ''' pending flag on success. With nothing pending the function ends without a Return, so it
    ''' yields False, the Boolean default.
    ''' </summary>
    Private Function updatePreTestNotes() As Boolean
        Dim rtn As Boolean

        Try
            If _preTestUpdate = True Then
                rtn = PdO.editMsg(_dsPreTestList, UI.ActiveSelection.site.site_code)
                If rtn = True Then
                    _preTestUpdate = False
                    Return True
                Else
                    MessageBox.Show(MultiLang.Translate("Pretest Message update failed!"), MultiLang.Translate("Pretest Message"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Pretest Message update failed!"), MultiLang.Translate("Pretest Message"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' dataRow is the q_belmemex_msg row whose data_value holds the note. defRow is the definition
    ''' row that gives the length limit.
    ''' </summary>
    Private Class PreTestNoteRTBTag
        Public dataRow As DataRow
        Public defRow As DataRow
    End Class

    ''' <summary>
    ''' Shows the asset's note for the given test type and tags the box with the rows needed to edit
    ''' and limit it. If the asset has no note for that type, one is created and the list reloaded;
    ''' if there is still none, the box stays empty with no tag.
    ''' </summary>
    Private Sub selectNewPreTestNotes(ByVal test_type_id As String)
        Dim dr() As DataRow

        ' Clearing the tag first means the key and focus handlers ignore the box until a note is
        ' found.
        rtbPreTestNotes.Tag = Nothing
        rtbPreTestNotes.Text = ""

        If _dsPreTestList Is Nothing Then
            Exit Sub
        End If

        ' The q_belmemex_msg_chr_data rows hold the test type as text in data_value, so the id is
        ' matched as a quoted string.
        dr = _dsPreTestList.Tables("q_belmemex_msg_chr_data").Select("data_value = '" & test_type_id & "'")
        If dr.Length = 0 Then
            createPreTestMsg(test_type_id)
            _dsPreTestList = getPreTestMsgList()
            dr = _dsPreTestList.Tables("q_belmemex_msg_chr_data").Select("data_value = '" & test_type_id & "'")
        End If

        If dr.Length < 1 Then Exit Sub

        Dim dataRow As DataRow = Nothing
        Dim defRow As DataRow
        Dim tagData As New PreTestNoteRTBTag


        dataRow = dr(0)
        'Get the row that needs to be updated
        defRow = _dsPreTestList.Tables("q_belmemex_msg").Select("msg_UUID = '" & dataRow("msg_UUID").ToString & "'")(0)

        ' The local defRow holds the q_belmemex_msg row matched by msg_UUID and goes into
        ' tagData.dataRow; tagData.defRow gets the data_value definition, whose max is 1000.
        tagData.defRow = _dsPreTestDef.Tables("msg").Select("name='data_value'")(0)
        tagData.dataRow = defRow

        'matching set in the definition, set up, and save
        rtbPreTestNotes.Tag = tagData
        ' Assumes data_value is not DBNull, since it is assigned straight to Text.
        rtbPreTestNotes.Text = defRow("data_value")
    End Sub

    ''' <summary>
    ''' Copies the box text into the message row when it differs, sets lc_ispending to 2 in Edit
    ''' mode and 0 otherwise, and flags the edit for updatePreTestNotes.
    ''' </summary>
    Private Sub rtbPreTestNotes_LostFocus(sender As Object, e As EventArgs) Handles rtbPreTestNotes.LostFocus
        Dim newVal As String
        Dim msgRow As DataRow
        Dim tagData As New PreTestNoteRTBTag

        Try
            ' A box without a tag holds no note, so there is nothing to write back.
            If sender.tag Is Nothing Then
                ' not set by this time??? Should not have happened
                Exit Sub
            End If

            tagData = sender.tag
            msgRow = tagData.dataRow
            newVal = sender.text

            If newVal <> msgRow("data_value") Then
                msgRow("data_value") = newVal
                'toggle to edit here
                If UI.activeSelection.appMode = AppMode.Edit Then
                    msgRow.Item("lc_ispending") = 2
                Else
                    msgRow.Item("lc_ispending") = 0
                End If
                _preTestUpdate = True
            End If
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Error setting new Pre Test Message"), MultiLang.Translate("Pre Test Message"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Blocks typing once the text reaches the definition row's max, except Backspace. Example:
    ''' with max 1000 and 1000 characters, a letter is dropped but Backspace still deletes.
    ''' </summary>
    Private Sub rtbPreTestNotes_KeyPress(sender As Object, e As KeyPressEventArgs) Handles rtbPreTestNotes.KeyPress

        If sender.tag Is Nothing Then
            ' not set by this time??? Should not have happened
            e.Handled = True
            Exit Sub
        End If

        Dim dataRow As DataRow
        Dim max As Integer
        Dim tagData As PreTestNoteRTBTag = sender.tag

        dataRow = tagData.defRow
        ' The max comes from the definition built in createPreTestListDS; the string "1000"
        ' converts to an Integer here.
        max = dataRow.Item("max")

        If sender.Text.Length >= max And Not e.KeyChar = ControlChars.Back Then
            e.Handled = True
        End If


    End Sub

    ''' <summary>
    ''' After confirmation, which defaults to No, disables every button so nothing else runs during
    ''' the reset, calls resetAssetTS and closes the form.
    ''' </summary>
    Private Sub resetAssetTSBtn_Click(sender As Object, e As EventArgs) Handles resetAssetTSBtn.Click

        Dim result As DialogResult
        result = MessageBox.Show(MultiLang.TranslateFormat("This will reset the Test Setup to that of the model it was created from.{0}Do you wish to continue?", Environment.NewLine), MultiLang.Translate("Reset Test Setup"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)

        If result = Windows.Forms.DialogResult.Yes Then
            ButtonTest.Enabled = False
            BottonSave.Enabled = False
            ButtonReset.Enabled = False
            ButtonCancel.Enabled = False
            Cursor.Current = Cursors.WaitCursor
            resetAssetTS()
            Cursor.Current = Cursors.Default
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Item type for ListTestType: Text is what the list shows through DisplayMember, and Tag
    ''' returns the test's attributes to processEvent.
    ''' </summary>
    Private Class ListItem

        Private m_Tag As belmemexTechSummaryAttribs

        Private m_Text As String


        Public Sub New(ByVal Tag As belmemexTechSummaryAttribs, ByVal Text As String)
            m_Tag = Tag
            m_Text = Text
        End Sub


        Public ReadOnly Property Text() As String
            Get
                Return m_Text
            End Get
        End Property


        Public ReadOnly Property Tag() As belmemexTechSummaryAttribs
            Get
                Return m_Tag
            End Get
        End Property

    End Class


End Class

End Namespace
