' Lets a user view and edit an asset's warning thresholds, stored as rows keyed by mloc, section
' and calc type in a dataset serialized into a data_value column. formInitialize must run before
' the form is shown; it loads the stored rows, the asset type's global template and the asset's
' sections, and builds section tabs, technology tabs and point list views. Picking a point fills
' eight text boxes whose Tags pair each template row with its stored row. Enter or leaving a box
' range-checks the value and adds, updates or deletes that row. OK or Apply saves, reports changes
' per section and queues a sync task.
Imports System.Collections.Generic
Imports Microsoft.VisualBasic
Imports belmemex.util

Partial Public Class FormAssetAA
    Inherits Global.belmemex.util.BelmemexForm

    'Declaration of Variables for soft tech object pointers
    Private _assetOrgSite As String = ""
    ''' <summary>
    ''' _assetOrgSite and _assetUUID together identify the asset in every data lookup on this form,
    ''' so both must be set through asset_org_site and asset_UUID before formInitialize runs.
    ''' </summary>
    Private _assetUUID As String = ""

    ''' <summary>
    ''' These three, with _assetUUID and _assetOrgSite, must all match in updateAssetInfo before the
    ''' title changes; _asDBSite and _asDBID are also written as last_upd_db_site and last_upd_db_id
    ''' when a model-based setting is saved.
    ''' </summary>
    Private _asDBID As String
    Private _asDBSite As String
    Private _asTypeCode As String
    ''' <summary>
    ''' Late-bound component objects fetched in formInitialize: _charting decides which key presses
    ''' the threshold boxes accept, and _msgCenter receives the per-section change messages and is
    ''' skipped when Nothing.
    ''' </summary>
    Private _charting As Object
    Private _openFormData As Object
    Private _msgCenter As Object
    ''' <summary>
    ''' Holds each list view that received at least one point; FormAssetAA_Load selects the first
    ''' item of entry 0.
    ''' </summary>
    Private _listViewPtrList As New ArrayList

    ''' <summary>
    ''' The list view and the key (mloc base type id) of the point last chosen;
    ''' updateOriginalDataSet refuses edits while either is unset or the key is empty.
    ''' </summary>
    Private _currentlySelectedListView As ListView
    Private _currentlySelectedListViewKey As String

    ''' <summary>
    ''' _originalAADS is the working copy edited by AddRows, UpdateRows and DeleteRows;
    ''' _comparisonDS is a snapshot taken at load and after each save, so
    ''' CompareInnerDatasets_InsertMsg describes only the changes made since then.
    ''' </summary>
    Private _originalAADS As DataSet
    Private _comparisonDS As DataSet
    ''' <summary>
    ''' _globalAATempDS is the template for the asset type: its grouped table feeds the point lists,
    ''' and its per-mloc table maps a point, section and calc type to mloc ids, ranges and decimal
    ''' places. _assetAADS is the outer dataset whose first row carries the serialized settings.
    ''' </summary>
    Private _globalAATempDS As DataSet
    Private _assetAADS As DataSet
    ''' <summary>
    ''' Set only when the asset had no stored settings table and a non-local template was read;
    ''' while it is set, saves go through createAssetAA instead of EditAssetAA.
    ''' </summary>
    Private _modelAADS As DataSet
    ''' <summary>
    ''' Section rows with duplicate section ids removed; used for the section tabs and for the
    ''' per-section loops at save time.
    ''' </summary>
    Private _sectionByAssetDS As New DataSet
    ''' <summary>
    ''' Set by DataSetHasBeenUpdated after any row change; Apply and OK save only while it is True.
    ''' </summary>
    Private _dataSetUpdated As Boolean

    ''' <summary>
    ''' Guards CheckMinMax against re-entry while its range message is showing.
    ''' </summary>
    Private _inMinMaxCheck As Boolean
    ''' <summary>
    ''' Holds the header most recently created by loadTabPage.
    ''' </summary>
    Private WithEvents _tabListViewColumnHeader As ColumnHeader
    ''' <summary>
    ''' _AARight is set by checkRights; _isPassed turns True only when formInitialize reaches its
    ''' end; _isModelCreatedAsset is True when the asset row's lc_model_created is "1" and selects
    ''' which reset the reset button performs.
    ''' </summary>
    Private _AARight As Boolean = False
    Private _isPassed As Boolean = False
    Private _isModelCreatedAsset As Boolean = False
    Public Sub setOpenFormData(ByRef openFormData As Object)
        _openFormData = openFormData
    End Sub
    ''' <summary>
    ''' Lets the caller check whether formInitialize loaded everything; any early return there
    ''' leaves it False.
    ''' </summary>
    Public ReadOnly Property is_passed As Boolean
        Get
            Return _isPassed
        End Get
    End Property
    ''' <summary>
    ''' Both references must be set before formInitialize, which uses them straight away for data
    ''' calls and component lookups.
    ''' </summary>
    Public Sub setpdoRef(ByRef pdo As Object)
        Me.PdO = pdo
    End Sub
    Public Sub setUiRef(ByRef UI As System.Windows.Forms.Form)
        Me.UI = UI
    End Sub
    'Property Set procs declared. 
    Public WriteOnly Property Setas_db_id() As String
        Set(ByVal Value As String)
            _asDBID = Value
        End Set
    End Property
    Public WriteOnly Property Setas_db_site() As String
        Set(ByVal Value As String)
            _asDBSite = Value
        End Set
    End Property
    Public WriteOnly Property Setas_type_code() As String
        Set(ByVal Value As String)
            _asTypeCode = Value
        End Set
    End Property
    Public WriteOnly Property asset_UUID() As String
        Set(ByVal Value As String)
            _assetUUID = Value
        End Set
    End Property
    Public WriteOnly Property asset_org_site As String
        Set(ByVal Value As String)
            _assetOrgSite = Value
        End Set
    End Property
    ''' <summary>
    ''' Order matters: the asset row loads first because the stored-settings fallback, the template
    ''' query and the title all read from it, and the template must load before the tabs because
    ''' loadTabPage fills list views from it. A missing asset only shows a warning. A data or tab
    ''' failure disables OK and Apply and returns early, leaving is_passed False.
    ''' </summary>
    Public Sub formInitialize()
        Dim originalAssetAADS As DataSet
        Dim isPassed As Boolean = False
        Cursor.Current = Cursors.WaitCursor

        _inMinMaxCheck = False
        _dataSetUpdated = False

        ' The asset counts as found only when getAssetsList returns a dataset whose first table
        ' has a row; Nothing and zero rows both lead to the warning.
        Dim assetDS As DataSet = PdO.getAssetsList(_assetOrgSite, _assetUUID)
        If Not assetDS Is Nothing Then
            If assetDS.Tables(0).Rows.Count > 0 Then
                isPassed = True
            End If
        End If
        If Not isPassed Then
            MessageBox.Show(MultiLang.Translate("Asset information could not be retrieved"), MultiLang.Translate("Missing Asset information"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else
            _isModelCreatedAsset = False
            Dim row As Object = assetDS.Tables(0).Rows(0)
            ' Only a non-null lc_model_created of "1" shows the reset button and marks the asset
            ' as model-created; any other value leaves both as they were.
            If Not row("lc_model_created") Is System.DBNull.Value Then
                If row("lc_model_created") = "1" Then
                    resetAAFromModelBtn.Visible = True
                    _isModelCreatedAsset = True
                End If
            End If
            ' The tag is appended only while the title holds no hyphen, so "Warning Settings"
            ' becomes "Warning Settings  -  TAG" once and later calls leave it alone.
            If Me.Text.Split(New Char() {"-"}).Length = 1 Then
                Me.Text = Me.Text & "  -  " & assetDS.Tables(0).Rows(0).Item("user_tag_ident")
            End If

            ' Exceptions from getting either component are passed on to the caller, and is_passed
            ' then stays False.
            Try
                _charting = UI.getComponentRef("Charting")
                _msgCenter = UI.getComponentRef("Messaging")
            Catch ex As Exception
                Throw ex
            End Try

            ' A nameplate failure is reported but does not stop the settings from loading.
            Try
                loadNamePlatePanel()
            Catch ex As Exception
                Debug.DisplayError(ex, "loading list view")
                MessageBox.Show(MultiLang.Translate("An error occurred while trying to gather asset information"), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
            Try
                _globalAATempDS = New DataSet
                _assetAADS = New DataSet

                ' getAssetAA takes a MultiAssetDataset, so a one-row table naming this asset's org
                ' site and UUID is built for the call.
                Dim multi_asset_dataset As DataSet = BelmemexDataset.GetMultiAssetDataset()
                Dim multi_asset_datarow As DataRow = multi_asset_dataset.Tables("MultiAssetDataset").NewRow
                multi_asset_datarow("asset_org_site") = _assetOrgSite
                multi_asset_datarow("asset_UUID") = _assetUUID
                multi_asset_dataset.Tables("MultiAssetDataset").Rows.Add(multi_asset_datarow)

                _assetAADS = PdO.getAssetAA(multi_asset_dataset)
                _originalAADS = New DataSet
                ' The settings serialized in data_value are unpacked into their own dataset, and a
                ' table named user_aa_mlocs is renamed so the rest of the form sees a single name.
                _originalAADS = General.GetInnerDataSet(_assetAADS, "data_value")
                If _originalAADS.Tables.Contains("user_aa_mlocs") Then
                    _originalAADS.Tables("user_aa_mlocs").TableName = "asset_aa_mlocs"
                End If
                ' DataTableCollection lookup falls back to a case-insensitive match, so
                ' asset_aa_mlocs passes this test. With no such table, an lc_aa_local_as of 0
                ' loads settings by the asset's lc_aa_tmp_id and sets _modelAADS; any other value
                ' starts from an empty inner dataset. Every later step reads Tables(0), so the
                ' settings table must come first.
                If _originalAADS.Tables("Asset_AA_Mlocs") Is Nothing Then
                    'Need to check if this stored model is local or global
                    'and read in from the appropriate dataset
                    If assetDS.Tables(0).Rows(0).Item("lc_aa_local_as") = 0 Then
                        Dim qr_ds_pm As New DataSet
                        qr_ds_pm.Tables.Add(New DataTable("q_belmemex_aa_user_by_tmp_id"))
                        qr_ds_pm.Tables("q_belmemex_aa_user_by_tmp_id").Columns.Add("user_g_aa_id", GetType(String))
                        Dim rw_pm As DataRow = qr_ds_pm.Tables(0).NewRow
                        rw_pm.Item("user_g_aa_id") = assetDS.Tables(0).Rows(0).Item("lc_aa_tmp_id")
                        qr_ds_pm.Tables(0).Rows.Add(rw_pm)
                        _modelAADS = PdO.getUserAAByTmpID(qr_ds_pm)
                        _originalAADS = General.GetInnerDataSet(_modelAADS, "data_value")
                    Else
                        originalAssetAADS = BelmemexDataset.GetAssetInnerAADataset()
                        _originalAADS = originalAssetAADS
                    End If
                End If
                ' The snapshot is taken before any edit, so the first save reports every change
                ' made in this session; AcceptChanges then marks the loaded rows unchanged.
                _comparisonDS = _originalAADS.Copy
                ' The global template is chosen by the asset's belmemex_as_type_id.
                _globalAATempDS = PdO.getGlobalAATemplate(assetDS.Tables(0).Rows(0).Item("belmemex_as_type_id"))
                _originalAADS.AcceptChanges()
            Catch ex As Exception
                ButtonOK.Enabled = False
                ButtonApply.Enabled = False
                MessageBox.Show(MultiLang.Translate("Unable to get warning settings data from database"), MultiLang.Translate("Asset Warning Settings"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.Cursor = Cursors.Default
                Exit Sub
            End Try
            Try
                ' The raw section list is copied before deduplication: the copy, with one row per
                ' section and technology, drives the technology tabs, while the deduplicated set
                ' gives one tab per section.
                Me._sectionByAssetDS = PdO.getBelmeMexSectionsByAssetList(_assetOrgSite, _assetUUID)
                Dim copyDataset = _sectionByAssetDS.Copy
                _sectionByAssetDS = RemoveDuplicateSections(_sectionByAssetDS)
                loadMotorSelectionTabs(_sectionByAssetDS, copyDataset)
            Catch ex As Exception
                Debug.DisplayError(ex, "")
                ButtonOK.Enabled = False
                ButtonApply.Enabled = False
                MessageBox.Show(MultiLang.Translate("Unable to initialize warning settings"), MultiLang.Translate("Asset Warning Settings"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.Cursor = Cursors.Default
                Exit Sub
            End Try
            ' Key filtering is attached in code; the four value boxes and the four percent boxes
            ' get separate handlers.
            AddHandler TextBoxAlertAbove1.KeyPress, AddressOf TextBoxAlert_KeyPress
            AddHandler TextBoxAlertBelow2.KeyPress, AddressOf TextBoxAlert_KeyPress
            AddHandler TextBoxAlarmAbove5.KeyPress, AddressOf TextBoxAlert_KeyPress
            AddHandler TextBoxAlarmBelow6.KeyPress, AddressOf TextBoxAlert_KeyPress

            AddHandler TextBoxAlertAbovePercent3.KeyPress, AddressOf TextBoxAlertPercent_KeyPress
            AddHandler TextBoxAlertBelowPercent4.KeyPress, AddressOf TextBoxAlertPercent_KeyPress
            AddHandler TextBoxAlarmAbovePercent7.KeyPress, AddressOf TextBoxAlertPercent_KeyPress
            AddHandler TextBoxAlarmBelowPercent8.KeyPress, AddressOf TextBoxAlertPercent_KeyPress

            _isPassed = True
            Cursor.Current = Cursors.AppStarting
        End If
    End Sub
    ''' <summary>
    ''' Outside Standalone mode the agent's cLO right decides edit access; Standalone always grants
    ''' it.
    ''' </summary>
    Private Sub checkRights()
        If UI.activeSelection.appMode <> Global.belmemex.util.AppMode.Standalone Then
            _AARight = UI.activeselection.agentrights.checkRights(agentRightsEnum.cLO)
        Else
            _AARight = True
        End If
    End Sub
    ''' <summary>
    ''' Keeps the first row for each trimmed section id and drops later ones; e.g. rows with ids 10,
    ''' 10 and 20 give two rows, 10 and 20, with 10 carrying the first row's values. The result has
    ''' the same columns as the input table.
    ''' </summary>
    Private Function RemoveDuplicateSections(ByVal asset_section_dataset As DataSet) As DataSet
        RemoveDuplicateSections = New DataSet
        RemoveDuplicateSections.Tables.Add(asset_section_dataset.Tables("section_by_asset_id").Clone())
        For Each asset_section_row As DataRow In asset_section_dataset.Tables("section_by_asset_id").Rows
            Dim rowFilter() As DataRow = RemoveDuplicateSections.Tables("section_by_asset_id").Select("belmemex_as_sect_id = '" & asset_section_row("belmemex_as_sect_id").ToString().Trim() & "'")
            If rowFilter.Length < 1 Then
                Dim new_datarow As DataRow = RemoveDuplicateSections.Tables("section_by_asset_id").NewRow
                copyDataRow(asset_section_row, new_datarow)
                RemoveDuplicateSections.Tables("section_by_asset_id").Rows.Add(new_datarow)
            End If
        Next
    End Function
    ''' <summary>
    ''' Assigning ItemArray copies all column values at once; both rows need the same column layout,
    ''' which the cloned table provides.
    ''' </summary>
    Private Sub copyDataRow(ByVal original_row As DataRow, ByRef new_row As DataRow)
        new_row.ItemArray = original_row.ItemArray
    End Sub

    ''' <summary>
    ''' Refreshes the title only when all five identifiers match this form's asset; a mismatch in
    ''' any one leaves the form unchanged.
    ''' </summary>
    Public Sub updateAssetInfo(ByVal asset_UUID As String, ByVal asset_org_site As String, _
                                  ByVal as_db_site As String, ByVal as_db_id As String, _
                                  ByVal as_type_code As String, ByVal asset_dataset As DataSet)
        If asset_UUID = _assetUUID And asset_org_site = _assetOrgSite And _
           as_db_id = _asDBID And as_db_site = _asDBSite And as_type_code = _asTypeCode Then
            Me.Text = MultiLang.TranslateFormat("Warning Settings  -  {0}", asset_dataset.Tables("asset").Rows(0).Item("user_tag_ident"))
        End If
    End Sub

    ''' <summary>
    ''' Sets edit access first, then builds one left-aligned tab per deduplicated section, each
    ''' holding a top-aligned technology tab control filled from the undeduplicated rows of that
    ''' section. A technology tab is added only if its list view got points. E.g. raw rows (10, A),
    ''' (10, B), (20, A) give section tabs 10 and 20, with technologies A and B under 10.
    ''' </summary>
    Private Sub loadMotorSelectionTabs(ByVal asset_sections_dataset As DataSet, ByVal section_and_tech_by_asset_dataset As DataSet)
        TabControlMotorSection.Alignment = TabAlignment.Left
        Dim assetSectionDR As DataRow
        Dim newTechPage As TabPage
        Dim techByAssetDR As DataRow
        Dim techByAssetDRArray() As DataRow
        Dim newTechTabControl As TabControl

        Dim isPendingFlag As String = ""
        Try
            ' Any failure reading the pending flag, such as a missing table or row, is treated as
            ' "0".
            isPendingFlag = _assetAADS.Tables("q_belmemex_aa_by_asset").Rows.Item(0).Item("lc_IsPending")
        Catch ex As Exception
            isPendingFlag = "0"
        End Try
        ' Without the right, input is locked. With it, input is locked only when the flag is "0"
        ' and the app runs in Admin mode; every other case leaves the boxes editable.
        checkRights()
        If _AARight Then
            If isPendingFlag = "0" And UI.activeselection.appmode = Global.belmemex.util.AppMode.Admin Then
                disableUserInput(True)
            Else
                disableUserInput(False)
            End If
        Else
            disableUserInput(True)
        End If
        For Each assetSectionDR In asset_sections_dataset.Tables("section_by_asset_id").Rows
            Dim newAssetSectionPage As TabPage = New TabPage(assetSectionDR("belmemex_as_sect_name"))
            'Add new tech tab control for each section
            newTechTabControl = New TabControl
            newTechTabControl.Alignment = TabAlignment.Top
            newTechTabControl.Dock = DockStyle.Fill
            'Get the techByAssetDR's for that section
            techByAssetDRArray = section_and_tech_by_asset_dataset.Tables("section_by_asset_id").Select("belmemex_as_sect_id = " & assetSectionDR("belmemex_as_sect_id"))

            For Each techByAssetDR In techByAssetDRArray
                newTechPage = New TabPage(techByAssetDR("belmemex_class_name"))
                If loadTabPage(newTechPage, assetSectionDR("belmemex_as_sect_id"), techByAssetDR("belmemex_tech_class_id")) Then
                    newTechTabControl.Controls.Add(newTechPage)
                End If
            Next techByAssetDR
            newAssetSectionPage.Controls.Add(newTechTabControl)
            Me.TabControlMotorSection.Controls.Add(newAssetSectionPage)
            ' Each technology tab control reloads the text boxes when its selected tab changes.
            AddHandler newTechTabControl.SelectedIndexChanged, AddressOf TabControlTech_SelectedIndexChanged
        Next assetSectionDR

    End Sub

    ''' <summary>
    ''' Returns False when the section and technology have no template points; the list view is
    ''' still placed on the page, but the caller then leaves the page out, and only list views with
    ''' points enter _listViewPtrList.
    ''' </summary>
    Private Function loadTabPage(ByRef new_tab_page As TabPage, ByVal belmemex_as_sect_id As String, ByVal belmemex_tech_class_id As String) As Boolean
        Dim hasPoints As Boolean = True
        Dim newListView As New ListView    'Create a system.windows.forms listview
        _tabListViewColumnHeader = New ColumnHeader    ' create the column header
        ' One header-less column spans the section tab control's width less 20 pixels, so each
        ' point shows as a single full-width row.
        _tabListViewColumnHeader.Width = Me.TabControlMotorSection.Width - 20
        newListView.Columns.AddRange(New ColumnHeader() {_tabListViewColumnHeader})    'Add the created column to the new list view.

        newListView.HideSelection = False
        newListView.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        newListView.BorderStyle = BorderStyle.FixedSingle
        newListView.Dock = DockStyle.Fill
        newListView.View = View.Details
        newListView.FullRowSelect = True
        newListView.HeaderStyle = ColumnHeaderStyle.None
        newListView.MultiSelect = False

        ' Clicks and key releases both route to processEvent, so moving with the arrow keys also
        ' reloads the boxes.
        AddHandler newListView.Click, AddressOf listViewNew_Click
        AddHandler newListView.KeyUp, AddressOf listViewNew_KeyUp

        addTestPointsToListView(newListView, belmemex_as_sect_id, belmemex_tech_class_id)
        If newListView.Items.Count > 0 Then
            _listViewPtrList.Add(newListView)
        Else
            hasPoints = False
        End If
        new_tab_page.Dock = DockStyle.Fill
        new_tab_page.Controls.Add(newListView)
        Return hasPoints
    End Function

    ''' <summary>
    ''' True makes the eight threshold boxes read-only and disables OK and Apply; False does the
    ''' reverse.
    ''' </summary>
    Private Sub disableUserInput(ByVal enable_control As Boolean)
        TextBoxAlertBelow2.ReadOnly = enable_control
        TextBoxAlarmBelow6.ReadOnly = enable_control
        TextBoxAlertAbove1.ReadOnly = enable_control
        TextBoxAlarmAbove5.ReadOnly = enable_control
        TextBoxAlertBelowPercent4.ReadOnly = enable_control
        TextBoxAlarmBelowPercent8.ReadOnly = enable_control
        TextBoxAlertAbovePercent3.ReadOnly = enable_control
        TextBoxAlarmAbovePercent7.ReadOnly = enable_control
        ButtonOK.Enabled = Not enable_control
        ButtonApply.Enabled = Not enable_control
    End Sub
    Private Sub listViewNew_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        processEvent(sender)
    End Sub


    Private Sub listViewNew_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        processEvent(sender)
    End Sub

    ''' <summary>
    ''' Records the list view that raised the event and, if an item is selected, loads the boxes for
    ''' that point and stores its key; a click that leaves nothing selected keeps the previous key
    ''' in place.
    ''' </summary>
    Private Sub processEvent(ByVal sender As Object)
        Dim tag As ListViewTag
        _currentlySelectedListView = sender
        If _currentlySelectedListView.SelectedIndices.Count = 0 Then Exit Sub 'return because there weren't any items selected.
        Dim lvItem As ListViewItem = _currentlySelectedListView.Items(_currentlySelectedListView.SelectedIndices.Item(0))
        tag = lvItem.Tag

        loadAAMLocTextBoxes(tag.key, tag.belmemex_eu_name, tag.belmemex_as_sect_id)
        _currentlySelectedListViewKey = tag.key

    End Sub

    ''' <summary>
    ''' Clears all eight boxes, their Tags and the four unit labels, then, for each template row of
    ''' this point and section, looks up the stored row by mloc id, section and calc type. Calc type
    ''' picks the box; a box with no stored row shows empty but still gets a Tag holding its
    ''' template row, so it can accept input. The percent boxes (3, 4, 7, 8) get no unit label. If
    ''' several template rows share a calc type, the last one fills the box.
    ''' </summary>
    Private Sub loadAAMLocTextBoxes(ByVal belmemex_mloc_base_type_id As String, ByVal belmemex_eu_name As String, ByVal belmemex_as_sect_id As String)
        TextBoxAlertAbove1.Text = ""
        TextBoxAlertBelow2.Text = ""
        TextBoxAlertAbovePercent3.Text = ""
        TextBoxAlertBelowPercent4.Text = ""
        TextBoxAlarmAbove5.Text = ""
        TextBoxAlarmBelow6.Text = ""
        TextBoxAlarmAbovePercent7.Text = ""
        TextBoxAlarmBelowPercent8.Text = ""

        TextBoxAlertAbove1.Tag = Nothing
        TextBoxAlertBelow2.Tag = Nothing
        TextBoxAlertAbovePercent3.Tag = Nothing
        TextBoxAlertBelowPercent4.Tag = Nothing
        TextBoxAlarmAbove5.Tag = Nothing
        TextBoxAlarmBelow6.Tag = Nothing
        TextBoxAlarmAbovePercent7.Tag = Nothing
        TextBoxAlarmBelowPercent8.Tag = Nothing

        LabelEu1.Text = ""
        LabelEu2.Text = ""
        LabelEu5.Text = ""
        LabelEu6.Text = ""

        Dim dr As DataRow
        ' Calc types absent from the template leave their box's Tag Nothing, which makes the key
        ' press handlers reject every key in that box.
        Dim rowFilterArray() As DataRow = _globalAATempDS.Tables("q_belmemex_aa_mlocs_by_belmemex_global").Select("belmemex_mloc_base_type_id = '" _
                                                                           & belmemex_mloc_base_type_id & "' and belmemex_as_sect_id = '" & belmemex_as_sect_id & "'")
        Dim tempRowFilter() As DataRow
        Dim tempDR As DataRow
        For Each dr In rowFilterArray
            Dim tagData As TextBoxTag
            tagData = New TextBoxTag()
            tempRowFilter = _originalAADS.Tables(0).Select("belmemex_mloc_id = '" & dr("belmemex_mloc_id") & "' and belmemex_as_sect_id = '" & belmemex_as_sect_id & "' and calc_type_id = '" & dr("calc_type") & "'")
            Dim rowValue As Single = 0
            If tempRowFilter.Length > 0 Then
                tempDR = tempRowFilter(0)
                ' The stored value goes through ParseNumberToInvariantCulture into a Single and is
                ' shown with CStr, which formats it in the current culture.
                rowValue = MultiLang.ParseNumberToInvariantCulture(tempDR("value"))

            Else
                tempDR = Nothing
            End If
            Dim calc_type = dr("calc_type").ToString()
            Select Case calc_type
                Case "1"
                    If tempDR Is Nothing Then
                        TextBoxAlertAbove1.Text = ""
                    Else
                        TextBoxAlertAbove1.Text = CStr(rowValue)
                    End If
                    tagData.RowGlobal = dr
                    tagData.RowAsset = tempDR
                    TextBoxAlertAbove1.Tag = tagData
                    If belmemex_eu_name Is System.DBNull.Value Then
                        LabelEu1.Text = ""
                    Else
                        LabelEu1.Text = belmemex_eu_name
                    End If

                Case "2"
                    If tempDR Is Nothing Then
                        TextBoxAlertBelow2.Text = ""
                    Else
                        TextBoxAlertBelow2.Text = CStr(rowValue)
                    End If
                    tagData.RowGlobal = dr
                    tagData.RowAsset = tempDR
                    TextBoxAlertBelow2.Tag = tagData
                    If belmemex_eu_name Is System.DBNull.Value Then
                        LabelEu2.Text = ""
                    Else
                        LabelEu2.Text = belmemex_eu_name
                    End If
                Case "3"
                    If tempDR Is Nothing Then
                        TextBoxAlertAbovePercent3.Text = ""
                    Else
                        TextBoxAlertAbovePercent3.Text = CStr(rowValue)
                    End If
                    tagData.RowGlobal = dr
                    tagData.RowAsset = tempDR
                    TextBoxAlertAbovePercent3.Tag = tagData
                Case "4"
                    If tempDR Is Nothing Then
                        TextBoxAlertBelowPercent4.Text = ""
                    Else
                        TextBoxAlertBelowPercent4.Text = CStr(rowValue)
                    End If
                    tagData.RowGlobal = dr
                    tagData.RowAsset = tempDR
                    TextBoxAlertBelowPercent4.Tag = tagData
                Case "5"
                    If tempDR Is Nothing Then
                        TextBoxAlarmAbove5.Text = ""
                    Else
                        TextBoxAlarmAbove5.Text = CStr(rowValue)
                    End If
                    If belmemex_eu_name Is System.DBNull.Value Then
                        LabelEu5.Text = ""
                    Else
                        LabelEu5.Text = belmemex_eu_name
                    End If
                    tagData.RowGlobal = dr
                    tagData.RowAsset = tempDR
                    TextBoxAlarmAbove5.Tag = tagData
                Case "6"
                    If tempDR Is Nothing Then
                        TextBoxAlarmBelow6.Text = ""
                    Else
                        TextBoxAlarmBelow6.Text = CStr(rowValue)
                    End If
                    If belmemex_eu_name Is System.DBNull.Value Then
                        LabelEu6.Text = ""
                    Else
                        LabelEu6.Text = belmemex_eu_name
                    End If
                    tagData.RowGlobal = dr
                    tagData.RowAsset = tempDR
                    TextBoxAlarmBelow6.Tag = tagData
                Case "7"
                    If tempDR Is Nothing Then
                        TextBoxAlarmAbovePercent7.Text = ""
                    Else
                        TextBoxAlarmAbovePercent7.Text = CStr(rowValue)
                    End If
                    tagData.RowGlobal = dr
                    tagData.RowAsset = tempDR
                    TextBoxAlarmAbovePercent7.Tag = tagData
                Case "8"
                    If tempDR Is Nothing Then
                        TextBoxAlarmBelowPercent8.Text = ""
                    Else
                        TextBoxAlarmBelowPercent8.Text = CStr(rowValue)
                    End If
                    tagData.RowGlobal = dr
                    tagData.RowAsset = tempDR
                    TextBoxAlarmBelowPercent8.Tag = tagData
            End Select
        Next

    End Sub


    ''' <summary>
    ''' Fills the list with template points for one section and technology, sorted by ordering_seq.
    ''' Each item shows the display column and carries a ListViewTag holding the mloc base type id
    ''' as key, the section id, and the unit name with DBNull turned into an empty string.
    ''' </summary>
    Private Sub addTestPointsToListView(ByRef new_list_view As ListView, ByVal belmemex_as_sect_id As String, ByVal belmemex_tech_class_id As String)
        'Clear the list view

        new_list_view.Items.Clear()
        Dim dr As DataRow
        Dim filterStr As String = String.Format("belmemex_as_sect_id = '{0}' and belmemex_tech_class_id ='{1}'", belmemex_as_sect_id, belmemex_tech_class_id)
        Dim rowFilterArray() As DataRow = _globalAATempDS.Tables("q_belmemex_aa_mlocs_grp_by_asset_type").Select(filterStr, "ordering_seq")
        For Each dr In rowFilterArray
            Dim newlistViewItem As ListViewItem = New ListViewItem(dr("display").ToString)
            Dim tag As ListViewTag
            tag = New ListViewTag
            tag.key = dr("belmemex_mloc_base_type_id")
            tag.belmemex_as_sect_id = belmemex_as_sect_id
            If dr("belmemex_eu_name") Is System.DBNull.Value Then
                tag.belmemex_eu_name = ""
            Else
                tag.belmemex_eu_name = dr("belmemex_eu_name")
            End If
            newlistViewItem.Tag = tag
            new_list_view.Items.Add(newlistViewItem)
        Next

    End Sub


    ''' <summary>
    ''' Rebuilds the nameplate panel from the asset summary on each call; old controls are cleared
    ''' first, so repeated calls from UpdateAssetNamePlate do not stack panels.
    ''' </summary>
    Private Sub loadNamePlatePanel()
        PanelNP.Controls.Clear()
        Dim nameplateDS As DataSet = PdO.getBelmeMexAssetSummaryList(_assetOrgSite, _assetUUID)
        Dim namePlatePanel As Panel = Spreads.CreateNamePlatePanel(Me.UI, nameplateDS, True, True, True)
        namePlatePanel.DockPadding.Left = 10
        PanelNP.Controls.Add(namePlatePanel)

        namePlatePanel.Dock = DockStyle.Fill
    End Sub


    Private Sub ButtonExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExit.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Selects the first item of the first registered list view and loads its boxes. It relies on
    ''' formInitialize having registered at least one list view with items, since it indexes entry 0
    ''' and item 0 directly.
    ''' </summary>
    Private Sub FormAssetAA_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim tag As ListViewTag
        Dim listView As ListView = _listViewPtrList(0)
        listView.Select()
        listView.Items(0).Selected = True
        _currentlySelectedListView = listView
        Dim lvItem As ListViewItem = _currentlySelectedListView.Items(_currentlySelectedListView.SelectedIndices.Item(0))
        tag = lvItem.Tag
        loadAAMLocTextBoxes(tag.key, tag.belmemex_eu_name, tag.belmemex_as_sect_id)
        _currentlySelectedListViewKey = tag.key
    End Sub

    ''' <summary>
    ''' Commits the box only on Enter. TextBoxTag is a structure, so sender.tag yields a copy; that
    ''' copy is updated by reference down the call chain and must be written back to the box's Tag,
    ''' or the box would keep pointing at an old or missing stored row.
    ''' </summary>
    Private Sub KeyUpHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs, ByVal textbox_number As Integer)
        Dim textBoxValue As String = sender.text
        Dim tag As TextBoxTag
        tag = sender.tag
        If e.KeyCode = Keys.Enter Then
            updateOriginalDataSet(tag, textBoxValue, sender, textbox_number)
            sender.tag = tag
        End If
    End Sub

    ''' <summary>
    ''' The eight KeyUp handlers differ only in the number passed; boxes 1, 2, 5 and 6 hold values
    ''' and boxes 3, 4, 7 and 8 hold percentages.
    ''' </summary>
    Private Sub TextBoxAlertAbove1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxAlertAbove1.KeyUp
        KeyUpHandler(sender, e, 1)
    End Sub

    Private Sub TextBoxAlertBelow2_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxAlertBelow2.KeyUp
        KeyUpHandler(sender, e, 2)
    End Sub
    Private Sub TextBoxAlertAbovePercent3_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxAlertAbovePercent3.KeyUp
        KeyUpHandler(sender, e, 3)
    End Sub
    Private Sub TextBoxAlertBelowPercent4_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxAlertBelowPercent4.KeyUp
        KeyUpHandler(sender, e, 4)
    End Sub
    Private Sub TextBoxAlarmAbove5_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxAlarmAbove5.KeyUp
        KeyUpHandler(sender, e, 5)
    End Sub

    Private Sub TextBoxAlarmBelow6_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxAlarmBelow6.KeyUp
        KeyUpHandler(sender, e, 6)
    End Sub
    Private Sub TextBoxAlarmAbovePercent7_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxAlarmAbovePercent7.KeyUp
        KeyUpHandler(sender, e, 7)
    End Sub
    Private Sub TextBoxAlarmBelowPercent8_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxAlarmBelowPercent8.KeyUp
        KeyUpHandler(sender, e, 8)
    End Sub

    ''' <summary>
    ''' Marks the form as changed and enables Apply; every row add, update and delete calls this.
    ''' </summary>
    Public Sub DataSetHasBeenUpdated()
        _dataSetUpdated = True
        ButtonApply.Enabled = True
    End Sub

    ''' <summary>
    ''' Saves only if something changed; a failed save shows a message and leaves the form open.
    ''' </summary>
    Private Sub ButtonApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonApply.Click
        Try
            If _dataSetUpdated Then
                UpdateDataBase()
                MessageBox.Show(MultiLang.Translate("Alert Alarm Settings have been Updated"), MultiLang.Translate("Alert Alarm"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("An Error occurred while updating Alert Alarm"), MultiLang.Translate("Alert Alarm"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Changes a row only when a point is chosen (key set and non-empty, list view set) and the
    ''' current list view has items.
    ''' </summary>
    Private Sub updateOriginalDataSet(ByRef current_textbox_tag As TextBoxTag, ByVal text_value As String, ByRef current_textbox As TextBox, ByVal textbox_number As Integer)
        If _currentlySelectedListViewKey Is Nothing Then
            Exit Sub
        End If
        If _currentlySelectedListViewKey = "" Then
            Exit Sub
        End If
        If _currentlySelectedListView Is Nothing Then
            Exit Sub
        End If
        If _currentlySelectedListView.Items.Count > 0 Then
            Dim tag As ListViewTag
            If _currentlySelectedListView.SelectedIndices.Count > 0 Then
                Dim lvItem As ListViewItem = _currentlySelectedListView.Items(_currentlySelectedListView.SelectedIndices.Item(0))
                tag = lvItem.Tag
            End If
            UpdateDataRow(current_textbox_tag, text_value, current_textbox)
        End If
    End Sub

    ''' <summary>
    ''' Chooses between delete, add and update. Empty text deletes any stored row. Otherwise the
    ''' value is range-checked against the template row; e.g. with min 0, max 50 and stored "10",
    ''' typing 80 shows the range message, puts "10" back and changes nothing, since the value is
    ''' the same. A valid value adds a row when none is stored, or updates the stored row when it
    ''' differs. Errors are shown, then rethrown.
    ''' </summary>
    Private Sub UpdateDataRow(ByRef current_textbox_tag As TextBoxTag, ByVal text_value As String, ByRef current_textbox As TextBox)
        Try
            Dim displayVal As String = ""
            If text_value = "" Then
                If Not current_textbox_tag.RowAsset Is Nothing Then
                    DeleteRows(current_textbox_tag.RowGlobal("belmemex_mloc_base_type_id"), current_textbox_tag.RowGlobal("belmemex_as_sect_id"), _
                                 current_textbox_tag.RowGlobal("calc_type"), current_textbox_tag.RowAsset)
                End If
            Else
                Dim oldVal As String
                If current_textbox_tag.RowAsset Is Nothing Then
                    oldVal = ""
                Else
                    oldVal = current_textbox_tag.RowAsset("value")
                End If
                ' CSng reads the text in the current culture. Text that is not a number, such as a
                ' lone "." or "-", puts back the stored value instead.
                If IsNumeric(text_value) Then
                    CheckMinMax(displayVal, CSng(text_value), current_textbox_tag.RowGlobal, oldVal)
                Else
                    displayVal = oldVal
                End If
                current_textbox.Text = displayVal
                ' Rejected input falls back to oldVal, so an empty result means no usable value
                ' was stored; any stored row in that case is removed.
                If displayVal <> "" Then
                    If current_textbox_tag.RowAsset Is Nothing Then
                        AddRows(current_textbox_tag.RowGlobal("belmemex_mloc_base_type_id"), current_textbox_tag.RowGlobal("belmemex_as_sect_id"), _
                                   current_textbox_tag.RowGlobal("calc_type"), current_textbox_tag.RowAsset, displayVal)
                    Else
                        'The row already exists and needs to be updated
                        If current_textbox_tag.RowAsset("value") <> displayVal Then
                            UpdateRows(current_textbox_tag.RowGlobal("belmemex_mloc_base_type_id"), current_textbox_tag.RowGlobal("belmemex_as_sect_id"), _
                             current_textbox_tag.RowGlobal("calc_type"), current_textbox_tag.RowAsset, displayVal)
                        End If
                    End If
                Else
                    If Not current_textbox_tag.RowAsset Is Nothing Then
                        DeleteRows(current_textbox_tag.RowGlobal("belmemex_mloc_base_type_id"), current_textbox_tag.RowGlobal("belmemex_as_sect_id"), _
                                    current_textbox_tag.RowGlobal("calc_type"), current_textbox_tag.RowAsset)
                    End If
                End If
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' OK saves the same way as Apply, then closes and disposes the form whether or not the save
    ''' succeeded.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Try
            If _dataSetUpdated Then
                UpdateDataBase()
                MessageBox.Show(MultiLang.Translate("Alert Alarm Settings have been Updated"), MultiLang.Translate("Alert Alarm"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("An Error occurred while updating Alert Alarm"), MultiLang.Translate("Alert Alarm"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        Me.Close()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Rounds the input to the template's decimal_point places before comparing with min_value and
    ''' max_value, so the rounded value is both checked and stored. E.g. decimal_point 2 turns
    ''' 12.3456 into "12.35"; with range 0 to 100 display_val becomes "12.35", with range 0 to 10 it
    ''' becomes old_val and a message names the range.
    ''' </summary>
    Private Sub CheckMinMax(ByRef display_val As String, ByVal text_value As Single, ByVal tag_data_row As DataRow, ByVal old_val As String)
        ' Showing the range message moves focus off the text box, which raises LostFocus and
        ' re-enters this check through LostFocusHandler. The flag makes that nested call return at
        ' once with display_val set to old_val, so the stored value is kept.
        If _inMinMaxCheck Then
            display_val = old_val
            Exit Sub
        End If
        Dim async_min_value As Single = tag_data_row("min_value")
        Dim async_max_value As Single = tag_data_row("max_value")
        Dim decimal_point As Integer = tag_data_row("decimal_point")
        _inMinMaxCheck = True
        ' DecimalFormat returns a string, which is converted back to Single for the comparison.
        text_value = DecimalFormat(text_value, decimal_point)
        If async_min_value > text_value Or async_max_value < text_value Then
            display_val = old_val
            MessageBox.Show(MultiLang.TranslateFormat("Value must be between {0} and {1}", async_min_value, async_max_value), MultiLang.Translate("Invalid Number"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            display_val = text_value
        End If
        _inMinMaxCheck = False
    End Sub

    ''' <summary>
    ''' FormatNumber rounds to the given number of decimals and applies the current culture's
    ''' separators; if it throws, plain CStr of the number is returned.
    ''' </summary>
    Public Shared Function DecimalFormat(ByVal original_num As Single, ByVal decimal_point As Integer) As String
        Try
            DecimalFormat = FormatNumber(original_num, decimal_point)
        Catch ex As Exception
            DecimalFormat = CStr(original_num)
        End Try
    End Function

    ''' <summary>
    ''' Builds a dot followed by one # per decimal place, e.g. 3 gives ".###" and 0 gives ".".
    ''' </summary>
    Private Function BuildDecimalFormatString(ByVal decimal_points As Integer) As String
        Dim i As Integer
        BuildDecimalFormatString = "."
        For i = 1 To decimal_points
            BuildDecimalFormatString = BuildDecimalFormatString & "#"
        Next
    End Function
    ''' <summary>
    ''' Commits the box whenever it loses focus, with the same copy and write-back of the structure
    ''' Tag as KeyUpHandler, so leaving a box saves its value without Enter.
    ''' </summary>
    Private Sub LostFocusHandler(ByVal sender As Object, ByVal e As System.EventArgs, ByVal textbox_number As Integer)
        Dim textBoxValue As String = sender.text
        Dim tag As TextBoxTag
        tag = sender.tag
        updateOriginalDataSet(tag, textBoxValue, sender, textbox_number)
        sender.tag = tag
    End Sub

    Private Sub TextBoxAlertAbove1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxAlertAbove1.LostFocus
        LostFocusHandler(sender, e, 1)
    End Sub

    Private Sub TextBoxAlertBelow2_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxAlertBelow2.LostFocus
        LostFocusHandler(sender, e, 2)
    End Sub
    Private Sub TextBoxAlertAbovePercent3_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxAlertAbovePercent3.LostFocus
        LostFocusHandler(sender, e, 3)
    End Sub
    Private Sub TextBoxAlertBelowPercent4_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxAlertBelowPercent4.LostFocus
        LostFocusHandler(sender, e, 4)

    End Sub
    Private Sub TextBoxAlarmAbove5_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxAlarmAbove5.LostFocus
        LostFocusHandler(sender, e, 5)
    End Sub
    Private Sub TextBoxAlarmBelow6_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxAlarmBelow6.LostFocus
        LostFocusHandler(sender, e, 6)
    End Sub
    Private Sub TextBoxAlarmAbovePercent7_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxAlarmAbovePercent7.LostFocus
        LostFocusHandler(sender, e, 7)

    End Sub
    Private Sub TextBoxAlarmBelowPercent8_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxAlarmBelowPercent8.LostFocus
        LostFocusHandler(sender, e, 8)
    End Sub

    ''' <summary>
    ''' Runs only when TabControlMotorSection is owner-drawn. The first three section tabs get red,
    ''' blue and magenta backgrounds and later tabs get no fill; text is drawn 2 pixels inside the
    ''' tab bounds in the highlight-text color.
    ''' </summary>
    Private Sub TabControl1_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles TabControlMotorSection.DrawItem
        ' Draw the background color based on 
        ' which tab is selected.
        Select Case e.Index
            Case 0
                e.Graphics.FillRectangle(Brushes.Red, e.Bounds)
            Case 1
                e.Graphics.FillRectangle(Brushes.Blue, e.Bounds)
            Case 2
                e.Graphics.FillRectangle(Brushes.Magenta, e.Bounds)


        End Select

        ' Use our accent color to draw the text.
        Dim rectangle As Rectangle
        rectangle = e.Bounds
        rectangle.Inflate(-2, -2)
        e.Graphics.DrawString(TabControlMotorSection.TabPages(e.Index).Text, Me.Font, System.Drawing.SystemBrushes.HighlightText, rectangle)
    End Sub

    ''' <summary>
    ''' Finds the technology tab control inside the newly selected section page, selects its first
    ''' tab if none is selected, and calls the technology handler directly so the boxes reload even
    ''' when the technology index did not change.
    ''' </summary>
    Private Sub TabControlMotorSection_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControlMotorSection.SelectedIndexChanged
        Dim techTabControl As TabControl = Nothing
        If sender.tabcount < 1 Then Exit Sub

        For Each item As Object In sender.SelectedTab.Controls   ' search for the technology tab control
            If TypeOf item Is TabControl Then
                techTabControl = item
                Exit For
            End If
        Next item
        If techTabControl.SelectedTab Is Nothing Then
            techTabControl.SelectedIndex = 0
        End If
        TabControlTech_SelectedIndexChanged(techTabControl, New EventArgs)
    End Sub
    ''' <summary>
    ''' Finds the list view on the selected technology page and makes it current. With items, it
    ''' enables the boxes, selects the first point and loads its boxes and key; with none, it
    ''' disables and clears the boxes.
    ''' </summary>
    Private Sub TabControlTech_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim listView As ListView = Nothing


        If sender.tabcount < 1 Then Exit Sub

        For Each item As Object In sender.SelectedTab.Controls   ' search for the listview
            If TypeOf item Is System.Windows.Forms.ListView Then
                listView = item
                Exit For
            End If
        Next item
        listView.Select()
        _currentlySelectedListView = listView
        If listView.Items.Count > 0 Then

            SetControlEnabled(True)
            'select the first item
            listView.Items.Item(0).Selected = True
            Dim lvItem As ListViewItem = _currentlySelectedListView.Items(_currentlySelectedListView.SelectedIndices.Item(0))
            Dim tag As ListViewTag
            tag = lvItem.Tag


            loadAAMLocTextBoxes(tag.key, tag.belmemex_eu_name, tag.belmemex_as_sect_id)
            _currentlySelectedListViewKey = tag.key
        Else

            SetControlEnabled(False)
        End If
    End Sub

    ''' <summary>
    ''' Sets the enabled state of the eight boxes and of Apply and always clears their text, while
    ''' Tags stay as they were until the next load replaces them. An enabled Apply still saves only
    ''' when _dataSetUpdated is set.
    ''' </summary>
    Private Sub SetControlEnabled(ByVal set_to_enabled As Boolean)
        TextBoxAlertBelow2.Enabled = set_to_enabled
        TextBoxAlarmBelow6.Enabled = set_to_enabled
        TextBoxAlertAbove1.Enabled = set_to_enabled
        TextBoxAlarmAbove5.Enabled = set_to_enabled
        TextBoxAlertBelowPercent4.Enabled = set_to_enabled
        TextBoxAlarmBelowPercent8.Enabled = set_to_enabled
        TextBoxAlertAbovePercent3.Enabled = set_to_enabled
        TextBoxAlarmAbovePercent7.Enabled = set_to_enabled
        TextBoxAlertBelow2.Text = ""
        TextBoxAlarmBelow6.Text = ""
        TextBoxAlertAbove1.Text = ""
        TextBoxAlarmAbove5.Text = ""
        TextBoxAlertBelowPercent4.Text = ""
        TextBoxAlarmBelowPercent8.Text = ""
        TextBoxAlertAbovePercent3.Text = ""
        TextBoxAlarmAbovePercent7.Text = ""
        ButtonApply.Enabled = set_to_enabled
    End Sub


    ''' <summary>
    ''' Rejects every key for a box whose Tag has no template row, which includes an unset Tag,
    ''' since converting Nothing to the structure gives empty fields. Otherwise
    ''' _charting.TextBox_ComboBox_NumbersOnly decides from the key, 5 and the template's
    ''' decimal_point, and a False result marks the key handled so it is dropped.
    ''' </summary>
    Private Sub TextBoxAlert_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim digits_to_right As Integer
        Dim tag_data = CType(sender.tag, TextBoxTag)
        If tag_data.RowGlobal Is Nothing Then
            e.Handled = True
            Exit Sub
        End If
        digits_to_right = tag_data.RowGlobal("decimal_point")
        e.Handled = Not _charting.TextBox_ComboBox_NumbersOnly(sender, e.KeyChar, 5, digits_to_right, True)
    End Sub

    ''' <summary>
    ''' The same filter as TextBoxAlert_KeyPress, attached to the four percent boxes.
    ''' </summary>
    Private Sub TextBoxAlertPercent_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim digits_to_right As Integer
        Dim tag_data = CType(sender.tag, TextBoxTag)
        If tag_data.RowGlobal Is Nothing Then
            e.Handled = True
            Exit Sub
        End If
        digits_to_right = tag_data.RowGlobal("decimal_point")
        e.Handled = Not _charting.TextBox_ComboBox_NumbersOnly(sender, e.KeyChar, 5, digits_to_right, True)
    End Sub

    ''' <summary>
    ''' Adds one stored row per template row matching point, section and calc type, copying mloc id,
    ''' severity rank and rstat code from the template and storing the value through
    ''' ParseNumberToString. TagRowAsset receives the last row added, so the box's Tag now points at
    ''' it; with no matching template row nothing is added and TagRowAsset becomes Nothing, though
    ''' the form is still marked as changed.
    ''' </summary>
    Private Sub AddRows(ByVal belmemex_mloc_base_type_id As String, ByVal belmemex_as_sect_id As String, ByVal calc_type As String, ByRef TagRowAsset As DataRow, ByVal NewVal As String)
        Dim dr As DataRow
        Dim rowFilterArray() As DataRow = _globalAATempDS.Tables("q_belmemex_aa_mlocs_by_belmemex_global").Select("belmemex_mloc_base_type_id = '" _
                                                                           & belmemex_mloc_base_type_id & "' and belmemex_as_sect_id = '" & belmemex_as_sect_id & "' and calc_type ='" & calc_type & "'")
        Dim new_data_row As DataRow = Nothing
        For Each dr In rowFilterArray
            new_data_row = _originalAADS.Tables(0).NewRow
            new_data_row("belmemex_mloc_id") = dr("belmemex_mloc_id")
            new_data_row("calc_type_id") = dr("calc_type")
            new_data_row("severity_rank_id") = dr("severity_rank")
            new_data_row("belmemex_as_sect_id") = belmemex_as_sect_id
            new_data_row("value") = MultiLang.ParseNumberToString(NewVal)

            new_data_row("rstat_type_code") = dr("rstat_type_code")
            _originalAADS.Tables(0).Rows.Add(new_data_row)


        Next
        DataSetHasBeenUpdated()
        TagRowAsset = new_data_row
    End Sub
    ''' <summary>
    ''' Clears the Tag's stored row first, then, for each matching template row, removes the first
    ''' stored row with the same mloc id, section and calc type. Rows.Remove drops the row outright
    ''' instead of marking it deleted, so it is simply absent when the datasets are compared.
    ''' </summary>
    Private Sub DeleteRows(ByVal belmemex_mloc_base_type_id As String, ByVal belmemex_as_sect_id As String, ByVal calc_type As String, ByRef tag_row_asset As DataRow)
        Dim dr As DataRow
        Dim rowFilterArray() As DataRow = _globalAATempDS.Tables("q_belmemex_aa_mlocs_by_belmemex_global").Select("belmemex_mloc_base_type_id = '" _
                                                                           & belmemex_mloc_base_type_id & "' and belmemex_as_sect_id = '" & belmemex_as_sect_id & "' and calc_type ='" & calc_type & "'")
        Dim rowFilterArrayOriginal() As DataRow
        tag_row_asset = Nothing
        For Each dr In rowFilterArray
            Dim rowCount As Integer = _originalAADS.Tables(0).Select("belmemex_mloc_id = '" & dr("belmemex_mloc_id") & "' and belmemex_as_sect_id = '" _
                                         & belmemex_as_sect_id & "' and calc_type_id = '" & dr("calc_type") & "'").Length
            If rowCount > 0 Then
                rowFilterArrayOriginal = _originalAADS.Tables(0).Select("belmemex_mloc_id = '" & dr("belmemex_mloc_id") & "' and belmemex_as_sect_id = '" _
                                                                         & belmemex_as_sect_id & "' and calc_type_id = '" & dr("calc_type") & "'")
                _originalAADS.Tables(0).Rows.Remove(rowFilterArrayOriginal(0))
            End If
        Next
        DataSetHasBeenUpdated()
    End Sub

    ''' <summary>
    ''' For each matching template row, rewrites the first stored row with the same mloc id, section
    ''' and calc type while keeping the column's kind: a String value goes through
    ''' ParseNumberToString, anything else through ParseNumberToInvariantCulture. Each template row
    ''' needs a stored match, since the (0) index throws otherwise. tag_row_asset receives the last
    ''' row written.
    ''' </summary>
    Private Sub UpdateRows(ByVal belmemex_mloc_base_type_id As String, ByVal belmemex_as_sect_id As String, ByVal calc_type As String, ByRef tag_row_asset As DataRow, ByVal new_value As String)
        Dim dr As DataRow
        Dim rowFilterArray() As DataRow = _globalAATempDS.Tables("q_belmemex_aa_mlocs_by_belmemex_global").Select("belmemex_mloc_base_type_id = '" _
                                                                           & belmemex_mloc_base_type_id & "' and belmemex_as_sect_id = '" & belmemex_as_sect_id & "' and calc_type ='" & calc_type & "'")
        Dim insertRow As DataRow = Nothing
        For Each dr In rowFilterArray
            insertRow = _originalAADS.Tables(0).Select("belmemex_mloc_id = '" & dr("belmemex_mloc_id") & "' and belmemex_as_sect_id = '" _
                                         & belmemex_as_sect_id & "' and calc_type_id = '" & calc_type & "'")(0)
            If TypeOf insertRow("value") Is String Then
                insertRow("value") = MultiLang.ParseNumberToString(new_value)
            Else
                insertRow("value") = MultiLang.ParseNumberToInvariantCulture(new_value)
            End If
        Next
        DataSetHasBeenUpdated()
        tag_row_asset = insertRow

    End Sub

    ''' <summary>
    ''' Saves the working settings, or the given bytes in their place when a reset supplies them.
    ''' With _modelAADS set, a fresh q_belmemex_aa_by_asset row is sent to createAssetAA. Otherwise
    ''' linked mlocs are copied, changes are reported against _comparisonDS before the snapshot is
    ''' refreshed, the bytes go into _assetAADS's first row, and EditAssetAA saves them. Apply is
    ''' disabled either way, and a False result throws so callers show an error.
    ''' </summary>
    Private Sub UpdateDataBase(Optional ByVal data_value_byte_array As Byte() = Nothing)
        Dim rc As Boolean
        If _modelAADS IsNot Nothing Then
            Dim model_aad_dataset As DataSet = New DataSet
            Dim aa_datatable As DataTable = New DataTable("q_belmemex_aa_by_asset")
            aa_datatable.Columns.Add("asset_org_site", GetType(String))
            aa_datatable.Columns.Add("asset_id", GetType(String))
            aa_datatable.Columns.Add("asset_UUID", GetType(String))
            aa_datatable.Columns.Add("data_value", GetType(String))
            aa_datatable.Columns.Add("lc_IsPending", GetType(String))
            aa_datatable.Columns.Add("gmt_last_updated", GetType(String))
            aa_datatable.Columns.Add("last_upd_db_site", GetType(String))
            aa_datatable.Columns.Add("last_upd_db_id", GetType(String))
            model_aad_dataset.Tables.Add(aa_datatable)
            If _originalAADS.Tables.Contains("user_aa_mlocs") Then
                _originalAADS.Tables("user_aa_mlocs").TableName = "asset_aa_mlocs"
            End If

            Dim datarow As DataRow = aa_datatable.NewRow
            datarow("asset_org_site") = _assetOrgSite
            datarow("asset_UUID") = _assetUUID
            If data_value_byte_array Is Nothing Then
                datarow("data_value") = Global.belmemex.util.General.DataSetToByteArray(_originalAADS)
            Else
                datarow("data_value") = data_value_byte_array
            End If
            datarow("lc_IsPending") = 0
            datarow("gmt_last_updated") = ""
            datarow("last_upd_db_site") = _asDBSite
            datarow("last_upd_db_id") = _asDBID

            aa_datatable.Rows.Add(datarow)
            rc = PdO.createAssetAA(model_aad_dataset, UI.activeSelection.site.site_code)
            addToAssetAAEACTaskQueue(_assetUUID)
        Else
            ' Copying linked mlocs must come before the change report and serialization so the
            ' copies are reported and saved, and the report must come before _comparisonDS is
            ' refreshed, or no differences would remain.
            RunAdditionalPdaMLocIDRoutine()

            CompareInnerDatasets_InsertMsg()
            If data_value_byte_array Is Nothing Then
                _comparisonDS = _originalAADS.Copy
                _assetAADS.Tables(0).Rows(0).Item("data_value") = Global.belmemex.util.General.DataSetToByteArray(_originalAADS)
            Else
                _assetAADS.Tables(0).Rows(0).Item("data_value") = data_value_byte_array
            End If

            ' Admin mode stores lc_IsPending 2 and any other mode 0; loadMotorSelectionTabs locks
            ' input for Admin users only while the flag reads "0".
            If UI.activeSelection.appMode = Global.belmemex.util.AppMode.Admin Then
                _assetAADS.Tables(0).Rows(0).Item("lc_IsPending") = 2

            Else
                _assetAADS.Tables(0).Rows(0).Item("lc_IsPending") = 0
            End If

            rc = PdO.EditAssetAA(_assetAADS, UI.activeSelection.site.site_code)
            addToAssetAAEACTaskQueue(_assetUUID)
        End If

        ButtonApply.Enabled = False
        If Not rc Then
            Throw New Exception("Could Not Save Changes")
        End If
    End Sub

    ''' <summary>
    ''' Queues a task for the asset on the current segment's EAC: it looks up the segment's EAM,
    ''' then that EAM's EAC list, using the first row of each, and queues nothing when the segment
    ''' has no EAM row. The task carries a JSON body naming the asset, a GMT request time and the
    ''' agent's ids. Any exception is swallowed, so a queue failure never turns a finished save into
    ''' an error.
    ''' </summary>
    Private Sub addToAssetAAEACTaskQueue(ByVal asset_uuid As String)
        Dim eac_uuid As String = ""
        Dim eam_uuid As String = ""
        Dim eamsegmentID As String = ""
        Dim eacDetailDS As New DataSet
        Dim eamConfigDS As New DataSet
        Dim eacUUIDDS As New DataSet
        Dim deviceDS As New DataSet

        Dim json_string As String = ""
        Dim SessionStatusData As String = ""
        Dim reqTime As DateTime
        Dim requestTime As String = ""

        ' A fresh GUID on each call keeps every queued task distinct.
        Dim task_uuid As Guid = Guid.NewGuid
        Try
            reqTime = DateTime.Now.ToUniversalTime
            requestTime = General.convertTestDateTimeStandardFormat(reqTime.ToString, BelmemexDateTimeFormatEnum.GMT)

            eamConfigDS = PdO.getEAMOnSegment(UI.activeSelection.Segment.segment_uuid)
            If eamConfigDS.Tables(0).Rows.Count > 0 Then
                eam_uuid = eamConfigDS.Tables(0).Rows(0).Item("eam_uuid").ToString
                eamConfigDS = New DataSet
                eamConfigDS = PdO.getEAMOnEACList(eam_uuid)

                eac_uuid = eamConfigDS.Tables(0).Rows(0).Item("eac_UUID").ToString
                ' The payload names only the asset; its update object is empty.
                SessionStatusData = "{  ""updateAssetAlertAlarm"": {""dataArea"": {""update"": { },""AssetAlertAlarm"": { ""asset_uuid"": """ & asset_uuid & """ } } } }"

                ' The call supplies the task queue table's layout; its rows are cleared and
                ' accepted so the transfer carries only the new task as an added row.
                eacDetailDS = PdO.getEACTaskQueue(, , , , , , , , , True, )
                eacDetailDS.Tables(0).Rows.Clear()
                eacDetailDS.AcceptChanges()

                Dim newTaskAssetrow As DataRow = eacDetailDS.Tables(0).NewRow
                newTaskAssetrow.Item("task_uuid") = task_uuid.ToString
                newTaskAssetrow.Item("eac_uuid") = eac_uuid
                newTaskAssetrow.Item("eam_uuid") = eam_uuid
                newTaskAssetrow.Item("gmt_request_time") = requestTime
                newTaskAssetrow.Item("agent_uuid") = UI.activeSelection.Agent.agent_uuid
                newTaskAssetrow.Item("org_agent_site") = UI.activeSelection.Agent.agent_org_site
                newTaskAssetrow.Item("priority") = "1"

                newTaskAssetrow.Item("completed") = "0"
                newTaskAssetrow.Item("gmt_last_updated") = requestTime
                newTaskAssetrow.Item("last_upd_db_site") = UI.activeSelection.Segment.segment_site
                newTaskAssetrow.Item("last_upd_db_id") = "1"
                newTaskAssetrow.Item("rstat_type_code") = "1"
                newTaskAssetrow.Item("lc_isPending") = "1"
                newTaskAssetrow.Item("eam_action_type") = "1"
                newTaskAssetrow.Item("data_value") = SessionStatusData

                eacDetailDS.Tables(0).Rows.Add(newTaskAssetrow)
                PdO.transferEACTaskQueue(eacDetailDS)
                sendBusSyncTaskMessage()
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds a syncTaskOnly message carrying the agent's uuid and sends its JSON text through
    ''' References.AzureBus after each queued task.
    ''' </summary>
    Private Sub sendBusSyncTaskMessage()
        'send bus message to enable auto sync of work order task / eac msg
        Dim synMsg As New eacDefinitions.bodInterface("syncTaskOnly", "9.0", "1.0", CStr(UI.activeSelection.Agent.agent_uuid),
                                                                          "", "", "", "", "", """message"" : ""sync status""", False)
        References.AzureBus.SendMessage(synMsg.getJsonString)

    End Sub
    ''' <summary>
    ''' Retitles the form when the UUID matches; unlike updateAssetInfo, only the UUID is compared.
    ''' </summary>
    Public Sub UpdateAssetName(ByVal asset_UUID As String, ByVal asset_org_site As String, _
                                  ByVal as_db_site As String, ByVal as_db_id As String, _
                                  ByVal as_type_code As String, ByVal new_name As String)
        If _assetUUID = asset_UUID Then
            Me.Text = MultiLang.TranslateFormat("Warning Settings  -  {0}", new_name)
        End If
    End Sub
    ''' <summary>
    ''' Reloads the nameplate when the UUID matches this form's asset.
    ''' </summary>
    Public Sub UpdateAssetNamePlate(ByVal asset_UUID As String, ByVal asset_org_site As String, _
                                 ByVal as_db_site As String, ByVal as_db_id As String, _
                                 ByVal as_type_code As String)
        If _assetUUID = asset_UUID Then
            loadNamePlatePanel()
        End If
    End Sub
    ''' <summary>
    ''' _isModelCreatedAsset chooses between resetting to the model's settings and resetting to the
    ''' asset default. Both branches ask for confirmation with No as the default button, lock the
    ''' inputs, reset and close the form, so the new values appear only after the form is reopened.
    ''' </summary>
    Private Sub resetAAFromModelBtn_Click(sender As Object, e As EventArgs) Handles resetAAFromModelBtn.Click
        If _isModelCreatedAsset Then
            If MessageBox.Show(MultiLang.TranslateFormat("This will reset the Asset warning settings to that of the model it was created from.{0}Do you wish to continue?", Environment.NewLine), MultiLang.Translate("Reset Warning settings"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                disableUserInput(True)
                resetAssetAA()
                Me.Close()
            End If
        Else
            If MessageBox.Show(MultiLang.TranslateFormat("This will reset the Asset warning settings.{0}Do you wish to continue?", Environment.NewLine), MultiLang.Translate("Reset Warning settings"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                disableUserInput(True)
                resetAssetAAToAssetDefault()
                Me.Close()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Fetches the asset's model and that model's settings, then saves the model's data_value bytes
    ''' as this asset's settings through UpdateDataBase in place of the edited rows; errors are
    ''' shown, not rethrown, so the caller still closes the form.
    ''' </summary>
    Private Sub resetAssetAA()
        Try
            Dim modelDS = PdO.getModelByAsset(_assetOrgSite, _assetUUID)
            Dim modelAADS = PdO.getModelAA(modelDS)
            UpdateDataBase(modelAADS.Tables(0).Rows(0)("data_value"))


            MessageBox.Show(MultiLang.TranslateFormat("Warning Settings have been reset successfully.{0}This form will now close.{0}Please reopen the form to view the changes.", Environment.NewLine), MultiLang.Translate("Reset Warning Settings"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("An error occurred while resetting the asset Warning Settings"), MultiLang.Translate("Reset Warning Settings Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Builds a q_belmemex_aa_asset_tmp row whose data_value holds one asset row for each template
    ''' row that has a value.
    ''' </summary>
    Private Sub SetDefaultAAFromGlobal(ByRef aa_asset_temp_dataset As DataSet, ByRef asset_aa_datarow As DataRow)
        ' The inner dataset is named and shaped like stored settings: one Asset_AA_Mlocs table
        ' with six string columns.
        Dim asset_aa_mloc_dataset As New DataSet("Asset_AA_Mlocs")
        Dim new_datarow As DataRow = aa_asset_temp_dataset.Tables("q_belmemex_aa_asset_tmp").NewRow
        new_datarow("rstat_type_code") = 1
        new_datarow("asset_org_site") = _assetOrgSite
        ' Admin mode marks the new row pending with 1, other modes with 0.
        If UI.activeSelection.appMode = Global.belmemex.util.AppMode.Admin Then
            new_datarow("lc_ispending") = 1
        Else
            new_datarow("lc_ispending") = 0
        End If
        asset_aa_mloc_dataset.Tables.Add("Asset_AA_Mlocs")
        asset_aa_mloc_dataset.Tables(0).Columns.Add("belmemex_mloc_id")
        asset_aa_mloc_dataset.Tables(0).Columns.Add("calc_type_id")
        asset_aa_mloc_dataset.Tables(0).Columns.Add("severity_rank_id")
        asset_aa_mloc_dataset.Tables(0).Columns.Add("belmemex_as_sect_id")
        asset_aa_mloc_dataset.Tables(0).Columns.Add("value")
        asset_aa_mloc_dataset.Tables(0).Columns.Add("rstat_type_code")

        ' When the component is available, it receives the temp dataset and a copy of the template
        ' through methodinterface "setassetaa", and the template it returns replaces
        ' _globalAATempDS for the rest of the form's life.
        Dim emaxComponent As Object = UI.getComponentRef("2")
        If emaxComponent IsNot Nothing Then
            Dim globalAACopyDS As DataSet = New DataSet
            globalAACopyDS = _globalAATempDS.Copy
            Dim emaxInterface As New Global.belmemex.util.methodInterfaceObjects.mceEmaxInterfaceObject
            emaxInterface.asset_dataset = aa_asset_temp_dataset
            emaxInterface.global_aa_dataSet = globalAACopyDS
            Dim emaxResult As Object = emaxComponent.methodinterface("setassetaa", emaxInterface)
            Dim emaxResultInterface As Global.belmemex.util.methodInterfaceObjects.mceEmaxInterfaceObject = emaxResult
            _globalAATempDS = emaxResultInterface.global_aa_dataSet
        End If

        ' Only template rows that carry a value produce stored rows.
        For Each global_aa_row As DataRow In _globalAATempDS.Tables("q_belmemex_aa_mlocs_by_belmemex_global").Select("(value Is Not Null)")

            addAAMlocRowFromTemplate(global_aa_row.Item("belmemex_mloc_base_type_id"), global_aa_row.Item("belmemex_as_sect_id"), global_aa_row.Item("calc_type"), global_aa_row.Item("value"), _globalAATempDS, asset_aa_mloc_dataset)

        Next
        new_datarow("data_value") = General.DataSetToByteArray(asset_aa_mloc_dataset)

        asset_aa_datarow = new_datarow
    End Sub

    ''' <summary>
    ''' Adds one row per template row matching point, section and calc type, skipping any mloc id
    ''' already present for that section and calc type, so the first value written for an mloc wins;
    ''' e.g. if another point already wrote mloc 7 for calc type 1 in this section, this call leaves
    ''' that row alone.
    ''' </summary>
    Private Sub addAAMlocRowFromTemplate(ByVal belmemex_mloc_base_type_id As String, ByVal belmemex_as_sect_id As String, ByVal calc_type As String, ByVal aa_mloc_value As String, ByVal global_aa_template_dataset As DataSet, ByRef asset_aa_mloc_dataset As DataSet)
        Dim rowFilterArray() As DataRow = global_aa_template_dataset.Tables("q_belmemex_aa_mlocs_by_belmemex_global").Select("belmemex_mloc_base_type_id = '" _
                                                                           & belmemex_mloc_base_type_id & "' and belmemex_as_sect_id = '" & belmemex_as_sect_id & "' and calc_type ='" & calc_type & "'")
        Dim row_filter() As DataRow
        Dim new_data_row As DataRow
        For Each dr As DataRow In rowFilterArray
            row_filter = asset_aa_mloc_dataset.Tables(0).Select("belmemex_mloc_id = '" & dr("belmemex_mloc_id") & "' and belmemex_as_sect_id = '" & belmemex_as_sect_id & "' and calc_type_id ='" & calc_type & "'")
            If row_filter.Length > 0 Then
                'Do nothing
            Else
                new_data_row = asset_aa_mloc_dataset.Tables(0).NewRow
                new_data_row("belmemex_mloc_id") = dr("belmemex_mloc_id")
                new_data_row("calc_type_id") = dr("calc_type")
                new_data_row("severity_rank_id") = dr("severity_rank")
                new_data_row("belmemex_as_sect_id") = belmemex_as_sect_id
                new_data_row("value") = aa_mloc_value
                new_data_row("rstat_type_code") = dr("rstat_type_code")
                asset_aa_mloc_dataset.Tables(0).Rows.Add(new_data_row)

            End If

        Next

    End Sub
    ''' <summary>
    ''' Builds one message per section listing added, changed and removed values by comparing
    ''' _originalAADS with _comparisonDS for each template row of that section. The check table
    ''' allows one pass per point, section and calc type, so when several template rows share that
    ''' key only the first one's mloc is compared. A message goes to _msgCenter only when it exists
    ''' and the section had a change.
    ''' </summary>
    Private Sub CompareInnerDatasets_InsertMsg()
        Dim sectionDR As DataRow
        Dim globalDR As DataRow
        Dim originalCheckDR As DataRow()
        Dim compDR As DataRow()
        Dim checkDS As New DataSet
        Dim addCheckDR As DataRow()
        Dim add_chk_dr As DataRow
        Dim rowVal As String
        Dim aaTypeName As String = ""

        checkDS.Tables.Add("check")
        checkDS.Tables("check").Columns.Add("belmemex_mloc_base_type_id", GetType(String))
        checkDS.Tables("check").Columns.Add("belmemex_as_sect_id", GetType(String))
        checkDS.Tables("check").Columns.Add("calc_type", GetType(String))
        For Each sectionDR In _sectionByAssetDS.Tables("section_by_asset_id").Rows
            Dim belmemex_as_sect_id As String = sectionDR("belmemex_as_sect_id")
            Dim sectMsg As String = ""
            Dim isFirstMatch As Boolean = False
            Dim rowFilterArray() As DataRow = _globalAATempDS.Tables("q_belmemex_aa_mlocs_by_belmemex_global").Select("belmemex_as_sect_id = '" & belmemex_as_sect_id & "'")
            For Each globalDR In rowFilterArray
                addCheckDR = checkDS.Tables("check").Select("belmemex_mloc_base_type_id='" & globalDR("belmemex_mloc_base_type_id") & "' and belmemex_as_sect_id='" _
                & globalDR("belmemex_as_sect_id") & "' and calc_type='" & globalDR("calc_type") & "'")
                If addCheckDR.Length <= 0 Then

                    rowVal = ""
                    Dim euName As String = globalDR("belmemex_eu_name").ToString()
                    'Set the object message based on change type
                    Select Case globalDR("calc_type").ToString()
                        Case "1"
                            aaTypeName = MultiLang.Translate("Warning caution above")
                        Case "2"
                            aaTypeName = MultiLang.Translate("Warning caution below")
                        Case "3"
                            aaTypeName = MultiLang.Translate("Change from baseline caution above")
                            euName = "%"
                        Case "4"
                            aaTypeName = MultiLang.Translate("Change from baseline caution below")
                            euName = "%"

                        Case "5"
                            aaTypeName = MultiLang.Translate("Warning alarm above")
                        Case "6"
                            aaTypeName = MultiLang.Translate("Warning alarm below")
                        Case "7"
                            aaTypeName = MultiLang.Translate("Change from baseline alarm above")
                            euName = "%"
                        Case "8"
                            aaTypeName = MultiLang.Translate("Change from baseline alarm below")
                            euName = "%"
                    End Select
                    ' Select returns current rows only, so rows marked deleted by
                    ' RunAdditionalPdaMLocIDRoutine count as absent here.
                    originalCheckDR = _originalAADS.Tables(0).Select("belmemex_mloc_id='" & globalDR("belmemex_mloc_id") & "' and belmemex_as_sect_id = '" _
                             & globalDR("belmemex_as_sect_id") & "' and calc_type_id = '" & globalDR("calc_type") & "'")
                    compDR = _comparisonDS.Tables(0).Select("belmemex_mloc_id='" & globalDR("belmemex_mloc_id") & "' and belmemex_as_sect_id = '" _
                            & globalDR("belmemex_as_sect_id") & "' and calc_type_id = '" & globalDR("calc_type") & "'")
                    Dim addedFlag As Boolean = False
                    ' A row present now but not in the snapshot is an addition, one present in
                    ' both with a different value is a change, and one present only in the
                    ' snapshot is a removal. E.g. a snapshot value 5 and a current value 7 for
                    ' calc type 1 give "'Warning caution above' value changed from 5<unit> to
                    ' 7<unit>".
                    If ((originalCheckDR.Length > 0) And (compDR.Length <= 0)) Then

                        rowVal = MultiLang.TranslateFormat("'{0}' value {1}{2} added", aaTypeName, originalCheckDR(0)("value"), euName)
                        addedFlag = True
                    ElseIf compDR.Length > 0 Then
                        If originalCheckDR.Length > 0 Then

                            If originalCheckDR(0)("value") <> compDR(0)("value") Then
                                rowVal = MultiLang.TranslateFormat("'{0}' value changed from {1}{2} to ", aaTypeName, compDR(0)("value"), euName) & originalCheckDR(0)("value") & euName
                                addedFlag = True
                            End If

                        Else
                            rowVal = MultiLang.TranslateFormat("'{0}' value {1}{2} removed", aaTypeName, compDR(0)("value"), euName)
                            addedFlag = True
                        End If
                    End If

                    If addedFlag Then

                        ' Each change line names the point and the section, and lines after the
                        ' first are joined with a carriage return.
                        rowVal = rowVal & MultiLang.TranslateFormat(" for '{0}' on section '{1}'", globalDR("display"), sectionDR("belmemex_as_sect_name"))
                        If isFirstMatch Then
                            sectMsg = sectMsg & Chr(13) & rowVal
                        Else
                            sectMsg = rowVal
                        End If
                        isFirstMatch = True
                    End If

                    add_chk_dr = checkDS.Tables("check").NewRow
                    add_chk_dr("belmemex_mloc_base_type_id") = globalDR("belmemex_mloc_base_type_id")
                    add_chk_dr("belmemex_as_sect_id") = globalDR("belmemex_as_sect_id")
                    add_chk_dr("calc_type") = globalDR("calc_type")
                    checkDS.Tables("check").Rows.Add(add_chk_dr)

                End If
            Next
            If isFirstMatch Then
                If Not _msgCenter Is Nothing Then
                    Dim msgProperties = New Global.belmemex.util.methodInterfaceObjects.composeWarningLevelChangeMsg
                    msgProperties.msgText = sectMsg
                    msgProperties.AssetOrgSite = _assetOrgSite
                    msgProperties.asset_UUID = _assetUUID
                    msgProperties.belmemex_as_sect_id = belmemex_as_sect_id
                    _msgCenter.methodInterface("composeWarningLevelChangeMsg", msgProperties)

                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Copies each source mloc's rows under every id listed in additional_belmemex_mloc_id. For
    ''' example, source A with rows for calc types 1 and 5, and a list "B,C", leaves B and C with
    ''' two rows each holding A's values.
    ''' </summary>
    Private Sub RunAdditionalPdaMLocIDRoutine()
        Dim sectionDR As DataRow
        Dim globalDRArray As DataRow()

        Dim originalDRArray As DataRow()
        Dim globalDR As DataRow
        Dim additionalMlocArray As List(Of String)
        Dim additionalMlocArray2() As String
        Dim additionMloc As String

        ' For each section, takes template rows with a non-null additional_belmemex_mloc_id and
        ' splits that text on commas without trimming, so "B, C" yields "B" and " C", while an
        ' all-blank value yields no targets.
        For Each sectionDR In _sectionByAssetDS.Tables("section_by_asset_id").Rows
            'Now run additional_belmemex_mloc_id routine, if config is an additional mloc, copy the current mloc tag name, enum, etc. to the other mloc based on the int value in the suffix (260-265)
            globalDRArray = _globalAATempDS.Tables("q_belmemex_aa_mlocs_by_belmemex_global").Select("belmemex_as_sect_id = '" & sectionDR("belmemex_as_sect_id") & "' and additional_belmemex_mloc_id is not null")
            For Each globalDR In globalDRArray
                ' The source rows are read once per template row, before any target is rewritten.
                originalDRArray = _originalAADS.Tables(0).Select("belmemex_mloc_id='" & globalDR("belmemex_mloc_id") & "' and belmemex_as_sect_id = '" _
                             & globalDR("belmemex_as_sect_id") & "'")
                additionalMlocArray = New List(Of String)

                If globalDR("additional_belmemex_mloc_id").ToString.Trim.Length > 0 Then
                    additionalMlocArray2 = globalDR("additional_belmemex_mloc_id").ToString.Split(",")
                    For Each additional In additionalMlocArray2
                        additionalMlocArray.Add(additional)
                    Next
                End If

                For Each additionMloc In additionalMlocArray
                    ' Every existing row of the target mloc is deleted first, across all sections
                    ' since the filter names no section, so each target ends up holding only the
                    ' copied rows; Delete marks loaded rows as deleted and Select skips them
                    ' afterwards.
                    Dim dr_filter = _originalAADS.Tables(0).Select("belmemex_mloc_id='" & additionMloc & "'")
                    For Each f_dr In dr_filter
                        f_dr.Delete()
                        ' Application.DoEvents processes pending window messages between rows,
                        ' keeping the form responsive during long copies.
                        Application.DoEvents()
                    Next

                    For Each originalMlocDR In originalDRArray
                        Dim newRow As DataRow = _originalAADS.Tables(0).NewRow
                        ' Each copy takes every column from the source row except
                        ' belmemex_mloc_id, which becomes the target id.
                        For Each col As DataColumn In _originalAADS.Tables(0).Columns
                            If col.ColumnName = "belmemex_mloc_id" Then
                                newRow.Item(col.ColumnName) = additionMloc
                            Else
                                newRow.Item(col.ColumnName) = originalMlocDR.Item(col.ColumnName)
                            End If
                        Next col

                        _originalAADS.Tables(0).Rows.Add(newRow)
                        Application.DoEvents()
                    Next originalMlocDR

                Next additionMloc
            Next globalDR
        Next sectionDR

    End Sub

    ''' <summary>
    ''' Pairs a box's template row (RowGlobal) with its stored row (RowAsset, Nothing when no value
    ''' is stored). As a structure it is copied whenever it is read from a Tag, which is why the
    ''' commit handlers write it back.
    ''' </summary>
    Private Structure TextBoxTag
        Public RowGlobal As DataRow
        Public RowAsset As DataRow
    End Structure
End Class
