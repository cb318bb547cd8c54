' Lets the user pick a tech class, then a section, then a test for the active asset, and starts
' that test through a late-bound tech component. The constructor checks rights. Callers must then
' call FormInitialize, which loads the asset's sections, runs the rights and lockout checks and
' builds one section GroupBox per tech class, with one FlowLayoutPanel of test buttons per
' section. Choosing a tech shows its section box, checking a section radio brings that section's
' panel to the front, and clicking a test button copies the test's attributes into
' References.UI.activeSelection.test before RunTest dispatches on the tech class id. Shared state
' is _dsTestSetup, the current tech and section, and the single _emaxTestButton that class "2"
' runs reuse.
Imports belmemex.util
Imports belmemex.util.selection

Namespace belmemex.assetmanager.simplified

    Public Class FormTestSelectionSimple
        Inherits Global.belmemex.util.BelmemexForm

        ''' <summary>
        ''' Set once, by checkRights in the constructor. In equipment mode both are True.
        ''' _testSetupRight decides whether RunEmaxPretestChecks may offer to save a modified test
        ''' setup.
        ''' </summary>
        Private _testSetupRight As Boolean
        Private _performTestRight As Boolean
        Private _assetUUID As String

        Private _assetSiteID As String

        ''' <summary>
        ''' Sections of the active asset, loaded in FormInitialize. It must be loaded before
        ''' SetupTestSelectionUI, because CreateSectionSelection passes it into the section grouping
        ''' query.
        ''' </summary>
        Private _dsAssetSections As Data.DataSet

        ''' <summary>
        ''' Layout metrics in pixels. Width and height size every test button and the flow panels.
        ''' Spacing sets the group box base height and the offsets used in TriggerSectionPanels.
        ''' </summary>
        Dim _defaultButtonWidth As Integer = 194
        Dim _defaultButtonHeight As Integer = 120
        Dim _defaultButtonSpacing As Integer = 10

        ''' <summary>
        ''' Section whose radio most recently raised CheckedChanged; replaced on every such event.
        ''' </summary>
        Dim _selectedSection As SectionSelectionItem

        ''' <summary>
        ''' Tech item chosen in TechComboBox. Only its SectionSelectionBox is shown and sized by
        ''' TriggerSectionPanels.
        ''' </summary>
        Dim _selectedTech As TechSelectionItem

        ''' <summary>
        ''' One item per tech class, in the order the tech group query returns. Filled in
        ''' SetupTestSelectionUI and walked on every tech change to hide all section boxes.
        ''' </summary>
        Dim _techsAvailable As Generic.List(Of TechSelectionItem)

        ''' <summary>
        ''' Same DataSet object the caller passed to FormInitialize, since DataSet is a reference
        ''' type. Edits made through FormShopSettings or the class "2" test selection land here, and
        ''' its modified rows decide whether RunEmaxPretestChecks offers a save.
        ''' </summary>
        Dim _dsTestSetup As Data.DataSet

        ''' <summary>
        ''' Test selection object of the tech component from the last RunTest. RunEmaxPretestChecks
        ''' reads IsTestValid from it late-bound, so a test must have been run first.
        ''' </summary>
        Private _testSelectionForm As Object

        ''' <summary>
        ''' One button reused across every class "2" run. RunTest relabels it, retags it and rewires
        ''' its click, and TestEmaxButton_click disables it while a test starts.
        ''' </summary>
        Private _emaxTestButton As New Button

        ''' <summary>
        ''' Rights are computed here, before FormInitialize, and are not refreshed for the life of
        ''' the form.
        ''' </summary>
        Public Sub New(ByRef reference_object As ReferenceObjects)
            MyBase.New(reference_object, True)

            ' Das ist erforderlich für den Designer.
            InitializeComponent()

            ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
            checkRights()
            EnableEmaxButton()

        End Sub

        ''' <summary>
        ''' The order matters. The three ComponentRightsChecker calls run before the test setup is
        ''' copied into activeSelection and before the UI is built from tech_summary_dataset, so any
        ''' changes those checks make are reflected in both. Any exception shows one generic error
        ''' and leaves the form partly built.
        ''' </summary>
        Public Sub FormInitialize(ByVal tech_summary_dataset As Data.DataSet, ByRef test_setup_dataset As Data.DataSet)
            Try
                _selectedSection = New SectionSelectionItem
                _selectedTech = New TechSelectionItem
                _techsAvailable = New Generic.List(Of TechSelectionItem)
                _dsTestSetup = test_setup_dataset

                'get asset sections datasets
                _dsAssetSections = References.Pdo.getBelmeMexSectionsByAssetList(ActiveAsset.asset_org_site, ActiveAsset.asset_UUID)

                Call ComponentRightsChecker.CheckTestupData(test_setup_dataset, tech_summary_dataset, ActiveAsset.asset_org_site, ActiveAsset.asset_UUID, References)

                Call ComponentRightsChecker.RemoveLockoutComponent(tech_summary_dataset, References.UI)

                Call ComponentRightsChecker.CheckTestSetupLockout(tech_summary_dataset, test_setup_dataset, References.UI)

                ' activeSelection gets a deep copy while _dsTestSetup keeps the original. Later
                ' edits reach activeSelection only when SaveTestSetup copies again.
                References.UI.activeSelection.test.test_setup = test_setup_dataset.Copy

                SetupTestSelectionUI(tech_summary_dataset)

                Me.TechComboBox.Focus()

                RetrieveNameplateAmdConditionCode()

                UpdateLabelsAndDisplay()

                ConditionCodeControl1.Initialize(References, References.ActiveAsset, Nothing)
            Catch ex As Exception
                MessageBox.Show(MultiLang.Translate("There was an error initalizing the form."), MultiLang.Translate("Test Selection"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Debug.DisplayError(ex, "")
            End Try

        End Sub
        ''' <summary>
        ''' Queries the asset summary for the active site and asset, and docks the nameplate panel
        ''' built from it so it fills pnlNameplate. DoEvents lets pending window messages, such as
        ''' painting, run before the query blocks.
        ''' </summary>
        Private Sub RetrieveNameplateAmdConditionCode()

            System.Windows.Forms.Application.DoEvents()

            Dim ds_summary As DataSet = PdO.getBelmeMexAssetSummaryList(References.ActiveSiteCode, ActiveAsset.asset_UUID)
            Dim control_panel As Panel = Spreads.CreateNamePlatePanel(UI, ds_summary, True, True, True, Nothing, True, Nothing)
            pnlNameplate.Controls.Add(control_panel)
            control_panel.Dock = DockStyle.Fill

        End Sub

        ''' <summary>
        ''' In equipment app mode both rights are granted without asking agentrights. Otherwise each
        ''' right is queried separately.
        ''' </summary>
        Public Sub checkRights()
            ''this checks the active selection agent rights
            If References.UI.activeSelection.appMode <> AppMode.equipment Then
                Me._testSetupRight = References.UI.activeselection.agentrights.checkRights(agentRightsEnum.testSetup)
                Me._performTestRight = References.UI.activeselection.agentrights.checkRights(agentRightsEnum.performTest)
            Else
                Me._testSetupRight = True
                Me._performTestRight = True
            End If

        End Sub

        ''' <summary>
        ''' Two passes. The first builds a TechSelectionItem and its section box for every tech
        ''' group. The second adds each item to TechComboBox and each box to GroupBox1, hidden and
        ''' disabled, except the first item, which is shown and selected. Setting SelectedItem
        ''' raises TechComboBox_SelectedIndexChanged, which sets _selectedTech and positions the
        ''' box. With no tech groups, the combo stays empty and _selectedTech stays the blank item
        ''' made in FormInitialize.
        ''' </summary>
        Private Sub SetupTestSelectionUI(ByRef tech_summary_dataset As Data.DataSet)
            Dim query As New QueryTestTech

            Dim panel_location As New Drawing.Point(20, 20)

            Dim tech_type_array_list As ArrayList = query.get_belmemex_tech_Groups(tech_summary_dataset)
            For Each tech_summary As belmemexTechSummaryAttribs In tech_type_array_list

                ' The section panels for every tech go into the same Panel2, and
                ' CreateSectionSelection returns the radio GroupBox for this tech.
                Dim section_selection_box As GroupBox = CreateSectionSelection(tech_summary_dataset, tech_summary.belmemex_tech_class_id, Me.controlPanelContainer.Panel2)

                Dim tech_selection_item As TechSelectionItem = LoadTechTypeSelection(tech_summary, section_selection_box)

                _techsAvailable.Add(tech_selection_item)

            Next

            Dim first_item_select As Boolean = True
            For Each tech As TechSelectionItem In _techsAvailable
                tech.SectionSelectionBox.Visible = False
                tech.SectionSelectionBox.Enabled = False
                TechComboBox.Items.Add(tech)
                GroupBox1.Controls.Add(tech.SectionSelectionBox)

                ' if this is the first tech selected we need to trigger the section selections to show
                If first_item_select Then
                    tech.SectionSelectionBox.Visible = True
                    tech.SectionSelectionBox.Enabled = True
                    first_item_select = False
                    Me.TechComboBox.SelectedItem = tech
                End If
            Next

            'take first of  tech_type_array_list
            If tech_type_array_list.Count > 0 Then
                Dim first_tech_summary_attrib As belmemexTechSummaryAttribs = CType(tech_type_array_list(0), belmemexTechSummaryAttribs)
            End If

        End Sub

        ''' <summary>
        ''' The radio's Tag bundles the section name, its attributes and its panel as a
        ''' SectionSelectionItem. SectionRadioButton_CheckedChanged reads that Tag to bring the
        ''' panel forward, and CheckedChanged fires on both checking and unchecking.
        ''' </summary>
        Private Function AddSectionSelection(ByVal tech_summary_attribs As belmemexTechSummaryAttribs, ByVal panel_to_add As Panel) As RadioButton

            Dim selection_data As New SectionSelectionItem(tech_summary_attribs.belmemex_as_sect_name, tech_summary_attribs, panel_to_add)
            Dim tech_section_selector As New RadioButton
            tech_section_selector.Tag = selection_data
            tech_section_selector.Text = tech_summary_attribs.belmemex_as_sect_name
            tech_section_selector.Font = New Drawing.Font(tech_section_selector.Font.FontFamily, 16, Drawing.FontStyle.Regular, GraphicsUnit.Pixel)

            AddHandler tech_section_selector.CheckedChanged, AddressOf SectionRadioButton_CheckedChanged

            Return tech_section_selector

        End Function

        ''' <summary>
        ''' For each section of the tech class, this builds a flow panel of test buttons, adds it to
        ''' control_container, and stacks a radio in the returned GroupBox. Radios start at (20, 20)
        ''' and sit 25 px apart, so three sections place them at y 20, 45 and 70. The box starts 30
        ''' high and grows by each radio's height. The first radio is checked at once, which
        ''' immediately brings its panel to the front.
        ''' </summary>
        Private Function CreateSectionSelection(ByVal tech_summary_dataset As Data.DataSet, ByVal tech_class_id As Integer, ByVal control_container As Control) As GroupBox

            Dim query As New QueryTestTech
            Dim test_type_array_list As ArrayList = query.get_belmemex_as_sect_name_Groups(tech_summary_dataset, Me._dsAssetSections, CStr(tech_class_id))

            Dim panel_location As New Drawing.Point(20, 20)
            Dim default_radio_button As RadioButton = Nothing
            Dim is_first_button As Boolean = True
            Dim nextSectionLocation As Point = New Point(20, 20)
            Dim section_selection_box As New GroupBox
            section_selection_box.Height = _defaultButtonSpacing * 3
            For Each tech_summary As belmemexTechSummaryAttribs In test_type_array_list

                Dim panel_to_add As FlowLayoutPanel = CreateFlowPanel()
                ''information to be loaded in with the right click menu for preset selections
                ''a preset selection within a tech type is chosen by a radio button which will show pllanel within the preset section

                'all section have 1 id

                Dim test_name_list As ArrayList = query.get_test_name_List(tech_summary_dataset, CType(tech_summary.belmemex_as_sect_id, Integer), tech_class_id, References.UI)
                ' A section with no tests still gets a radio and an empty panel.
                If test_name_list.Count > 0 Then
                    LoadTestButtons(test_name_list, 0, panel_to_add)
                End If

                ' Every section panel sits at (0, 0) in the shared container, so the panel brought
                ' to front last is the one visible.
                control_container.Controls.Add(panel_to_add)

                Dim section_radio_button As RadioButton = AddSectionSelection(tech_summary, panel_to_add)
                ''add selector to combo box on main selection panel area
                section_radio_button.Location = nextSectionLocation
                section_selection_box.Controls.Add(section_radio_button)
                section_selection_box.Text = MultiLang.Translate("Section")
                section_selection_box.Height += section_radio_button.Height
                nextSectionLocation = New Drawing.Point(20, nextSectionLocation.Y + 25)

                panel_location = New Drawing.Point(20, 20)
                ' Only the first section is checked by default; the others stay unchecked until
                ' the user picks one.
                If is_first_button Then
                    default_radio_button = section_radio_button
                    section_radio_button.Checked = True
                    is_first_button = False
                End If
            Next

            Return section_selection_box

        End Function

        ''' <summary>
        ''' Panels flow top down and measure (194*2)+30 = 418 wide by (120*4)+75 = 555 high with the
        ''' default metrics.
        ''' </summary>
        Private Function CreateFlowPanel() As FlowLayoutPanel

            Dim new_panel As New FlowLayoutPanel
            With new_panel
                .Location = New Point(0, 0)
                .FlowDirection = FlowDirection.TopDown
                .Width = (_defaultButtonWidth * 2) + 30
                .Height = (_defaultButtonHeight * 4) + 75
            End With

            Return new_panel

        End Function

        ''' <summary>
        ''' The item's Name holds the tech class id and its Text the class name. The section box
        ''' travels with it so a tech change can show the right box.
        ''' </summary>
        Private Function LoadTechTypeSelection(ByVal tech_class_attrib As belmemexTechSummaryAttribs, ByVal group_box As GroupBox) As TechSelectionItem

            Dim tech_type_control As New TechSelectionItem
            With tech_type_control
                .Name = tech_class_attrib.belmemex_tech_class_id
                .BelmemexTechSummaryAttribs = tech_class_attrib
                .Text = tech_class_attrib.belmemex_class_name
                .SectionSelectionBox = group_box
            End With

            Return tech_type_control

        End Function

        ''' <summary>
        ''' Copies the chosen test's fields into activeSelection.test before TriggerTest runs,
        ''' including tech_type_id, which setActiveSelection does not set.
        ''' </summary>
        Private Sub SetActiveSelectionReferences(ByVal tag_obj As belmemexTechSummaryAttribs)

            With References.UI.activeselection.test
                .belmemex_as_sect_name = tag_obj.belmemex_as_sect_name
                .belmemex_class_name = tag_obj.belmemex_class_name
                .belmemex_as_sect_id = tag_obj.belmemex_as_sect_id
                .test_type_id = tag_obj.test_type_id
                .test_name = tag_obj.test_name
                .testSelectionMethodCall = tag_obj.testSelectionMethodCall
                .tech_type_id = tag_obj.belmemex_tech_class_id
            End With


        End Sub


        ''' <summary>
        ''' Adds one Combo Test button. When component access 6 is granted, its Tag becomes the
        ''' first attribute with test_type_id 7 and a click opens showDCComboTest on component "1".
        ''' Otherwise the button is added disabled. If no attribute has type 7, the Tag stays
        ''' Nothing.
        ''' </summary>
        Private Sub LoadComboTestButtons(ByVal test_type_array_list As ArrayList, ByVal control_container As Control)

            Dim combo_test_button As Button = CreatePresetButton()
            combo_test_button.Text = MultiLang.Translate("Combo Test")
            combo_test_button.Width = Me._defaultButtonWidth
            combo_test_button.Height = Me._defaultButtonHeight

            ''check component right
            If UI.checkComponentAccess(6) Then
                For Each tech_summary_attrib As belmemexTechSummaryAttribs In test_type_array_list

                    '7 is combo test
                    If tech_summary_attrib.test_type_id = 7 Then
                        combo_test_button.Tag = tech_summary_attrib
                        Exit For
                    End If
                Next
                AddHandler combo_test_button.Click, AddressOf ComboStandardTestButton_Click
            Else
                combo_test_button.Enabled = False
            End If
            control_container.Controls.Add(combo_test_button)

        End Sub

        ''' <summary>
        ''' One button per test attribute. The Tag carries the attribute that TestButton_Click reads
        ''' back. Only test type 23 is gated by component access; every other test button keeps the
        ''' default enabled state.
        ''' </summary>
        Private Sub LoadTestButtons(ByRef test_type_array_list As ArrayList, ByVal current_test_count As Integer, ByVal control_container As Control)

            Dim next_button_y_location As Integer = _defaultButtonHeight + _defaultButtonSpacing

            For Each tech_summary_attrib As belmemexTechSummaryAttribs In test_type_array_list


                current_test_count += 1

                Dim new_test_button = Me.CreatePresetButton()
                With new_test_button
                    .Text = tech_summary_attrib.test_name
                    .Tag = tech_summary_attrib
                    ' The name joins class id, section id and test type id, for example class 1,
                    ' section 3, type 5 gives "1_3_5".
                    .Name = tech_summary_attrib.belmemex_tech_class_id & "_" & tech_summary_attrib.belmemex_as_sect_id & "_" & tech_summary_attrib.test_type_id
                End With

                ''if test type is the voltage current dc then check for componnent right
                If CDbl(tech_summary_attrib.test_type_id) = 23 Then

                    ''check component right
                    If UI.checkComponentAccess(6) Then
                        new_test_button.Enabled = True
                    Else
                        new_test_button.Enabled = False
                    End If
                End If

                AddHandler new_test_button.Click, AddressOf TestButton_Click

                control_container.Controls.Add(new_test_button)
            Next

        End Sub

        ''' <summary>
        ''' Default button size with a bold 16-pixel font in the button's default family.
        ''' </summary>
        Private Function CreatePresetButton() As Button

            Dim new_preset_button As New Button
            With new_preset_button
                .Height = _defaultButtonHeight
                .Width = _defaultButtonWidth
                .Font = New Drawing.Font(.Font.FontFamily, 16, Drawing.FontStyle.Bold, GraphicsUnit.Pixel)
            End With

            Return new_preset_button

        End Function

        ''' <summary>
        ''' Runs the test against the active asset's site and UUID.
        ''' </summary>
        Private Sub TriggerTest(ByVal tech_summary_attrib As belmemexTechSummaryAttribs)

            Dim tech_component As Object = References.UI.getComponentRef(tech_summary_attrib.belmemex_tech_class_id)

            RunTest(tech_summary_attrib, ActiveAsset.asset_org_site, ActiveAsset.asset_UUID)

        End Sub

        ''' <summary>
        ''' Resolves the tech component by class id late-bound, loads a fresh test setup for the
        ''' asset, records the component's test selection for the pretest checks and fills
        ''' activeSelection. It then dispatches on the class id. Ids other than "1" and "2" still
        ''' update activeSelection but open nothing.
        ''' </summary>
        Private Sub RunTest(ByVal tech_summary_attrib As belmemexTechSummaryAttribs, ByVal asset_org_site As String, ByVal asset_uuid As String)


            Dim tech_component As Object = UI.getcomponentRef(tech_summary_attrib.belmemex_tech_class_id)

            Dim test_setup_dataset As DataSet = PdO.getTestSetupDatasetByAsset(asset_org_site, asset_uuid)


            Me._testSelectionForm = tech_component.testselection

            setActiveSelection(tech_summary_attrib, asset_org_site, asset_uuid)

            ''setup methodInterface caller in UI.activeselection.test so the openForm class can initialize the form
            ''set up testTypeID and test_setup in the activeselection
            Select Case tech_summary_attrib.belmemex_tech_class_id

                Case "1"       ''1 - emax
                    ' Class "1" gets the freshly loaded test setup, and the method named by
                    ' testSelectionMethodCall is invoked by name.
                    tech_component.testselection.test_setup = test_setup_dataset ''need slash down the line
                    tech_component.methodInterface(tech_summary_attrib.testSelectionMethodCall, New Object)

                Case "2"       '' 2 - mce
                    Dim test_selection As Object = tech_component.testSelection
                    ' Class "2" is initialized with this form's _dsTestSetup, not the fresh
                    ' dataset, so setup edits made there are seen by RunEmaxPretestChecks.
                    test_selection.forminitialize(Me.UI, Me._dsTestSetup)
                    Me.UI.addform(test_selection.View)
                    CType(test_selection.view, Form).Dock = DockStyle.Fill
                    ' The view is registered in openformdata by its hash code, the same key the
                    ' menu controller gets for the button below.
                    References.UI.openformdata.addform(test_selection.View.GetHashCode, test_selection.View.text, test_selection.View)


                    Me._emaxTestButton.Text = MultiLang.Translate("Begin Test")
                    Me._emaxTestButton.Tag = New SimplifiedButtonTag("Begin Test", SimplifiedIconSelection.green_go, tech_summary_attrib)
                    Me._emaxTestButton.Width = 160
                    EnableEmaxButton()
                    ' Removing before adding keeps exactly one click handler on the reused button
                    ' after repeated runs; RemoveHandler is a no-op when none is attached.
                    RemoveHandler Me._emaxTestButton.Click, AddressOf TestEmaxButton_click
                    AddHandler Me._emaxTestButton.Click, AddressOf TestEmaxButton_click
                    References.UI.simplifiedmenucontroller.AddButtonToPanel(Me._emaxTestButton, test_selection.View.GetHashCode)

                    CType(test_selection.View, Form).Show()
            End Select
        End Sub

        Private Sub EnableEmaxButton()
            Me._emaxTestButton.Visible = True
            Me._emaxTestButton.Enabled = True
        End Sub

        Private Sub DisableEmaxButton()
            Me._emaxTestButton.Visible = False
            Me._emaxTestButton.Enabled = False
        End Sub

        ''' <summary>
        ''' Returns False only when the test selection reports an invalid test; otherwise it returns
        ''' True. GetChanges returns Nothing when no rows are Modified, so added or deleted rows
        ''' alone never prompt. Without the setup right the user is told the setup will not be
        ''' saved; with it, a Yes answer saves.
        ''' </summary>
        Public Function RunEmaxPretestChecks() As Boolean

            If Me._testSelectionForm.IsTestValid = False Then
                Return False
            End If

            Dim saveResult As Integer
            Dim testSetupDs As DataSet = Me._dsTestSetup.GetChanges(DataRowState.Modified)

            If testSetupDs IsNot Nothing Then
                If (Not Me._testSetupRight) Then
                    MessageBox.Show(MultiLang.Translate("Test setup will not be saved"), MultiLang.Translate("Rights Notification"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    saveResult = MsgBox(MultiLang.Translate("Do you want to save test setup settings?"), MsgBoxStyle.YesNo + MsgBoxStyle.Question, MultiLang.Translate("Test Selection"))
                    If saveResult = MsgBoxResult.Yes Then
                        SaveTestSetup()
                    End If
                End If
            End If

            Return True

        End Function

        ''' <summary>
        ''' Besides the test fields, this stores the active asset's site, UUID and a freshly queried
        ''' asset summary, which the class "1" test relies on.
        ''' </summary>
        Private Sub setActiveSelection(ByVal right_tab_attribs As belmemexTechSummaryAttribs, ByVal asset_org_site As String, ByVal asset_UUID As String)

            UI.activeSelection.test.belmemex_as_sect_id = right_tab_attribs.belmemex_as_sect_id
            UI.activeSelection.test.belmemex_as_sect_name = right_tab_attribs.belmemex_as_sect_name
            UI.activeSelection.test.belmemex_class_name = right_tab_attribs.belmemex_class_name

            UI.activeSelection.test.test_name = right_tab_attribs.test_name
            ''test_type_id equal test_spec_sect_type_trend.test_spec_sect_type_trend_id
            UI.activeSelection.test.test_type_id = right_tab_attribs.test_type_id
            ''either from test id or trend, this for button once user click on run test either new mode or load spec and die(trend)
            UI.activeSelection.test.testSelectionMethodCall = right_tab_attribs.testSelectionMethodCall

            ''this is an emax test requirement
            UI.activeSelection.test.asset_org_site = ActiveAsset.asset_org_site
            UI.activeSelection.test.asset_UUID = ActiveAsset.asset_UUID
            UI.activeselection.test.assetsummary = PdO.getBelmeMexAssetSummaryList(ActiveAsset.asset_org_site, ActiveAsset.asset_UUID)

        End Sub

        ''' <summary>
        ''' Hides every tech's section box first, because only one may be visible and enabled at a
        ''' time.
        ''' </summary>
        Private Sub TriggerTestPanels()

            For Each tech As TechSelectionItem In _techsAvailable
                tech.SectionSelectionBox.Visible = False
                tech.SectionSelectionBox.Enabled = False
            Next

            TriggerSectionPanels()

        End Sub

        ''' <summary>
        ''' Places the selected box 10 px in and combo height plus 30 px down, 20 px narrower than
        ''' GroupBox1, and sets GroupBox1 tall enough for the combo, the box and 40 px of spacing.
        ''' For example, a 24 px combo and an 80 px box give 144. The checked radio's handler then
        ''' runs again, because the panels of all techs share one container and another tech's panel
        ''' may be in front.
        ''' </summary>
        Private Sub TriggerSectionPanels()

            If _selectedTech.SectionSelectionBox IsNot Nothing Then
                _selectedTech.SectionSelectionBox.Visible = True
                _selectedTech.SectionSelectionBox.Enabled = True
                _selectedTech.SectionSelectionBox.Location = New Point(_defaultButtonSpacing, TechComboBox.Height + _defaultButtonSpacing * 3)
                _selectedTech.SectionSelectionBox.Width = GroupBox1.Width - _defaultButtonSpacing * 2
                GroupBox1.Height = TechComboBox.Height + _selectedTech.SectionSelectionBox.Height + _defaultButtonSpacing * 4
            End If
            For Each ctrl As Control In _selectedTech.SectionSelectionBox.Controls
                If TypeOf ctrl Is RadioButton Then
                    Dim radioButton As RadioButton = CType(ctrl, RadioButton)
                    If radioButton.Checked Then
                        SectionRadioButton_CheckedChanged(radioButton, New System.EventArgs)
                    End If
                End If
            Next

        End Sub

        ''' <summary>
        ''' Shows temperature and voltage only when station settings are used; otherwise
        ''' lblStationSettings appears in their place. Called again after the shop settings dialog
        ''' so changed values show.
        ''' </summary>
        Private Sub UpdateLabelsAndDisplay()

            With References.UI.simplifiedModeData
                Me.lblTemp.Text = MultiLang.TranslateFormat("Ambient Temperature: {0} °Celsius", .StationTesterTemperature)
                Me.lblVoltage.Text = MultiLang.TranslateFormat("Voltage: {0} Volts", .stationTesterVoltage)

                Me.lblTemp.Visible = .UseStationSettings
                Me.lblVoltage.Visible = .UseStationSettings
                Me.lblStationSettings.Visible = Not .UseStationSettings
            End With


        End Sub
        ''' <summary>
        ''' Copies the button's test attributes into activeSelection and opens showDCComboTest on
        ''' component "1".
        ''' </summary>
        Private Sub ComboMceEmaxTestButton_Click(sender As Object, e As EventArgs)

            Dim current_button As Button = DirectCast(sender, Button)
            SetActiveSelectionReferences(DirectCast(current_button.Tag, belmemexTechSummaryAttribs))

            Dim tech_component As Object = Me.References.UI.getcomponentref("1")
            tech_component.methodinterface("showDCComboTest", Nothing)

        End Sub

        Private Sub ComboStandardTestButton_Click(sender As Object, e As EventArgs)

            Dim current_button As Button = DirectCast(sender, Button)
            SetActiveSelectionReferences(DirectCast(current_button.Tag, belmemexTechSummaryAttribs))

            Dim tech_component As Object = Me.References.UI.getcomponentref("1")
            tech_component.methodinterface("showDCComboTest", Nothing)

        End Sub

        ''' <summary>
        ''' The button is disabled first so it cannot start a second run while the checks and their
        ''' dialogs are open. The SimplifiedButtonTag set in RunTest carries the test attributes. On
        ''' success the button stays disabled; a failed check or any exception re-enables it.
        ''' </summary>
        Private Sub TestEmaxButton_click(sender As Object, e As EventArgs)


            Try

                DisableEmaxButton()

                Dim button_tag As SimplifiedButtonTag = DirectCast(sender.tag, SimplifiedButtonTag)

                Dim tech_summary_attribs As belmemexTechSummaryAttribs = DirectCast(button_tag.Tag, belmemexTechSummaryAttribs)

                Dim tech_component As Object = UI.getcomponentRef(tech_summary_attribs.belmemex_tech_class_id)

                Dim canRunTest As Boolean = RunEmaxPretestChecks()

                If canRunTest Then
                    Dim methodName As String = tech_summary_attribs.testSelectionMethodCall
                    tech_component.methodInterface(methodName)
                    DisableEmaxButton()
                Else
                    EnableEmaxButton()
                End If

            Catch ex As Exception
                EnableEmaxButton()
                Debug.DisplayError(ex, "Attempting to run EMAX test from simplified form")
                MessageBox.Show(MultiLang.Translate("An error occurred while attempting to run the EMax test:") & Environment.NewLine & ex.Message, MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End Sub

        ''' <summary>
        ''' Writes the setup for the active site. AcceptChanges then clears the Modified state, so
        ''' the next pretest check does not prompt again, and activeSelection gets a new copy. On
        ''' failure the changes stay pending and the next check asks again. The cursor is reset on
        ''' both paths.
        ''' </summary>
        Private Sub SaveTestSetup()
            Cursor.Current = Cursors.WaitCursor

            Try
                References.Pdo.editAssetTestSetupDataset(_dsTestSetup, UI.activeSelection.site.site_code)
                _dsTestSetup.AcceptChanges()
                UI.activeSelection.test.test_setup = _dsTestSetup.Copy

                MessageBox.Show(MultiLang.Translate("Test Setup saved!"), MultiLang.Translate("Setup Saved"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                MessageBox.Show(MultiLang.Translate("There was an error in saving test setup."), MultiLang.Translate("Test Setup"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            Cursor.Current = Cursors.AppStarting

        End Sub

        ''' <summary>
        ''' Fills activeSelection from the clicked button's attributes, then runs the test, with a
        ''' wait cursor meanwhile.
        ''' </summary>
        Private Sub TestButton_Click(sender As Object, e As EventArgs)

            Me.Cursor = Cursors.WaitCursor

            Dim current_button As Button = DirectCast(sender, Button)
            Dim tech_summary_attrib As belmemexTechSummaryAttribs = DirectCast(current_button.Tag, belmemexTechSummaryAttribs)

            SetActiveSelectionReferences(tech_summary_attrib)

            TriggerTest(tech_summary_attrib)

            Me.Cursor = Cursors.Default

        End Sub

        ''' <summary>
        ''' Removes this form's openformdata entry, keyed by its hash code as RunTest does for
        ''' views, then closes and disposes the form.
        ''' </summary>
        Private Sub btnCancel_Click(sender As Object, e As EventArgs)

            Me.References.UI.openformdata.removeForm(Me.GetHashCode)

            Me.Close()
            Me.Dispose()

        End Sub

        ''' <summary>
        ''' The late-bound SelectedItem is the TechSelectionItem added in SetupTestSelectionUI.
        ''' </summary>
        Private Sub TechComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TechComboBox.SelectedIndexChanged


            _selectedTech = sender.selecteditem

            TriggerTestPanels()

        End Sub

        ''' <summary>
        ''' The Tag is the SectionSelectionItem set in AddSectionSelection. Its panel is brought in
        ''' front of the other section panels sharing the container.
        ''' </summary>
        Private Sub SectionRadioButton_CheckedChanged(sender As Object, e As System.EventArgs)

            _selectedSection = DirectCast(sender.tag, SectionSelectionItem)

            If _selectedSection.Panel IsNot Nothing Then
                _selectedSection.Panel.BringToFront()
            End If

        End Sub

        ''' <summary>
        ''' The modal dialog edits _dsTestSetup and the simplified mode data in place; the labels
        ''' are refreshed once it closes.
        ''' </summary>
        Private Sub btnShopMeasurements_Click(sender As Object, e As EventArgs) Handles btnShopMeasurements.Click

            Dim nextForm As New FormShopSettings(References.UI, _dsTestSetup, References.UI.simplifiedmodedata)
            nextForm.ShowDialog()

            UpdateLabelsAndDisplay()

        End Sub
        ''' <summary>
        ''' Sets the tooltip on the control that raised the hover, btnShopMeasurements.
        ''' </summary>
        Private Sub btnExit_MouseHover(sender As Object, e As EventArgs) Handles btnShopMeasurements.MouseHover

            ToolTip.SetToolTip(CType(sender, Control), MultiLang.Translate("Test Station Settings"))

        End Sub

        ''' <summary>
        ''' The shared button is re-enabled each time the form is shown, in case an earlier run left
        ''' it disabled.
        ''' </summary>
        Private Sub FormTestSelectionSimple_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
            EnableEmaxButton()
        End Sub
    End Class


End Namespace
