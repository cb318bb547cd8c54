' Shows a model's alert and alarm limits for an asset and lets the user pick that model from a
' combo box. FormInitialize records the asset, or the first row of a multi-asset dataset, and
' locks the limit text boxes. It then runs init, which fills the combo box, loads the model's
' stored limit data and a global template for the asset type, and calls loadMotorSelectionTabs.
' Selecting a point in a tab's ListView, by click, key or tab change, fills eight limit boxes from
' the template rows and any matching stored values. Changing the combo model reloads both datasets
' from that model's template id and rebuilds the lists. OK and Assign both call
' setAssetReferenceToModel; OK then closes, while Cancel closes without that call.
Imports ProcessLayerDef
Imports BelteDor
Imports ZenroLin
Imports belmemex.util
Imports AssetManager.belmemex.assetmanager


Namespace belmemex.assetmanager
Partial Public Class FormModelWarningSettings
    Inherits BelmemexForm

#Region "Declarations"
    Private _openFormData As Object
    ''' <summary>
    ''' These three fields name the model whose limits are loaded; init seeds them from the first
    ''' model of the asset type, then replaces them with the combo box's selected model.
    ''' </summary>
    Private _modelDBSite As String = ""
    Private _modelDBID As String = ""
    Private _modelID As String = ""
    ''' <summary>
    ''' These asset fields are filled by FormInitialize, either from its arguments or from the first
    ''' row of a multi-select dataset.
    ''' </summary>
    Private _assetTypeCode As String = ""
    Private _assetDBSite As String = ""
    Private _assetDBID As String = ""
    Private _assetOrgSite As String = ""
    Private _assetUUID As String = ""
    ''' <summary>
    ''' Becomes True only when init reaches its end without error; FormInitialize uses it to choose
    ''' between disabling OK and Assign or selecting the first list.
    ''' </summary>
    Private _isPassed As Boolean = False
    ''' <summary>
    ''' Set by checkRights: True in user-asset-view mode, otherwise the agent's warning-settings
    ''' right.
    ''' </summary>
    Private _AARight As Boolean = False
    ''' <summary>
    ''' True when FormInitialize received a multi-select dataset; loadComboBoxTemplate then looks up
    ''' models with a copy of that dataset instead of a single asset row.
    ''' </summary>
    Private _isMulti As Boolean = False
    'plist of available listview controls
    Private _listViewPtrList As New ArrayList
    ''' <summary>
    ''' These two fields track the list and item key last shown; HighlightAndSelectFirstList, the
    ''' tab handler and processEvent all update them together.
    ''' </summary>
    Private _currentlySelectedListView As ListView
    Private _currentlySelectedListViewKey As String

    ''' <summary>
    ''' Stored in each limit text box's Tag: RowGlobal is the template row for that calc type,
    ''' RowAsset is the matching stored value row, or Nothing when none exists.
    ''' </summary>
    Private Structure TextBoxTag
        Dim RowGlobal As DataRow
        Dim RowAsset As DataRow
    End Structure
    ''' <summary>
    ''' loadTabPage replaces ColumnHeader1 for every new ListView, so it refers to the header of the
    ''' last list built.
    ''' </summary>
    Private WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Private WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    ''' <summary>
    ''' Holds the inner data_value dataset of the loaded limit data; loadAAMLocTextBoxes reads
    ''' stored values from its first table by mloc id, section and calc type.
    ''' </summary>
    Private _originalDS As DataSet 'complete list of tags for asset aa template
    ''' <summary>
    ''' Global template for the asset type: q_belmemex_aa_mlocs_grp_by_asset_type feeds the list
    ''' items, q_belmemex_aa_mlocs_by_belmemex_global the per-calc-type rows behind the text boxes.
    ''' </summary>
    Private _globalDS As DataSet 'complete list of tags for asset aa template
    ''' <summary>
    ''' Outer dataset of the PdO call; init also reads belmemex_as_type_id from its first row to
    ''' fetch the global template.
    ''' </summary>
    Private _modelAADS As DataSet 'dataset of aa_by_model for specific model
    Private _sectionByAssetDS As DataSet 'list of calc point by section and asset type
    Private _modelListDS As DataSet
    ''' <summary>
    ''' Kept from FormInitialize so loadComboBoxTemplate can copy it for the model lookup.
    ''' </summary>
    Private _multiSelectDS As DataSet
    Private _assetInterface As AssetInterface
    Private _testHistoryRefVal As Object
    ''' <summary>
    ''' Holds the model selected in the combo box, saved both after loading the combo and on each
    ''' model change.
    ''' </summary>
    Private _currentlySelectedValues As Object
#End Region

    Public Sub New(ByRef references As ReferenceObjects)
        MyBase.New(references, True)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub 'New

    Public Sub setOpenFormData(ByRef open_form_data As Object)

        _openFormData = open_form_data


    End Sub
    Public WriteOnly Property testHistoryRef As Object

        Set(value As Object)

            _testHistoryRefVal = value

        End Set

    End Property
    Public WriteOnly Property setAssetInterface As Object

        Set(value As Object)

            _assetInterface = value

        End Set

    End Property
    Public Sub setpdoRef(ByRef pdo As Object)

        MyBase.PdO = pdo

    End Sub
    Public Sub setUiRef(ByRef UI As System.Windows.Forms.Form)

        Me.UI = UI


    End Sub
    Public WriteOnly Property Setas_org_site As String

        Set(as_org_site As String)

            _assetOrgSite = as_org_site

        End Set

    End Property
    Public WriteOnly Property Setas_type_code As String

        Set(value As String)

            _assetTypeCode = value

        End Set

    End Property
    Public WriteOnly Property model_id As String

        Set(as_model_id As String)

            _modelID = as_model_id

        End Set

    End Property
    Public WriteOnly Property model_db_site As String

        Set(as_model_db_site As String)

            _modelDBSite = as_model_db_site

        End Set

    End Property
    Public WriteOnly Property model_db_id As String

        Set(as_model_db_id As String)

            _modelDBID = as_model_db_id

        End Set

    End Property
    ''' <summary>
    ''' Only the first row of multi_select_dataset sets the asset fields; the whole dataset is kept
    ''' for the model lookup. Example: three selected assets give the first asset's site, UUID, db
    ''' site, db id and type code, and _isMulti becomes True.
    ''' </summary>
    Public Sub FormInitialize(asset_org_site As String, asset_UUID As String, as_db_site As String, as_db_id As String, as_type_code As String, Optional multi_select_dataset As DataSet = Nothing, Optional set_combo_box_read_only As Boolean = False)

        If multi_select_dataset IsNot Nothing Then
            _multiSelectDS = multi_select_dataset
            With _multiSelectDS.Tables(0).Rows(0)

                _assetOrgSite = CType(.Item("asset_org_site"), String)
                ' asset_UUID goes through ToString before the cast, unlike the other columns, so a
                ' non-string value there is converted rather than cast.
                _assetUUID = CType(.Item("asset_UUID").ToString, String)
                _assetDBSite = CType(.Item("as_db_site"), String)
                _assetDBID = CType(.Item("as_db_id"), String)
                _assetTypeCode = CType(.Item("as_type_code"), String)

            End With
            _isMulti = True
        Else
            _assetOrgSite = asset_org_site
            _assetUUID = asset_UUID
            _assetDBSite = as_db_site
            _assetDBID = as_db_id
            _assetTypeCode = as_type_code

        End If
        ' The limit boxes are locked before any loading; no method in this class passes False, and
        ' the combo box is disabled only when asked.
        disableUserInput(True, set_combo_box_read_only)
        Init()
        ' When init stops early (no models or a load error), OK and Assign are turned off;
        ' otherwise the first point of the first list is shown and rights are checked.
        If _isPassed = False Then
            assignBtn.Enabled = False
            okBtn.Enabled = False
        Else
            HighlightAndSelectFirstList()
            checkRights()
        End If
    End Sub
    ''' <summary>
    ''' Called as Init by FormInitialize, since VB names ignore case. The steps run in order: model
    ''' list, combo box, status list, limit data, global template, tabs; a data or tab failure exits
    ''' with _isPassed still False.
    ''' </summary>
    Public Sub init()


        'Retrieve the list of models for this asset type
        _modelListDS = PdO.GetModelListByAsType(_assetTypeCode)
        ' An asset type with no models shows a message and leaves _isPassed False, so
        ' FormInitialize disables the buttons.
        If _modelListDS.Tables(0).Rows.Count = 0 Then
            System.Windows.Forms.MessageBox.Show(MultiLang.Translate("There are no models of this type available."), MultiLang.Translate("No Model Type Available"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            _isPassed = False
            Exit Sub
        Else
            ' The first model row of the type seeds these fields; they are then taken from the
            ' model the combo box preselects.
            _modelDBSite = _modelListDS.Tables(0).Rows(0).Item("model_db_site")
            _modelDBID = _modelListDS.Tables(0).Rows(0).Item("model_db_id")
            _modelID = _modelListDS.Tables(0).Rows(0).Item("model_id")

            ' Setting SelectedIndex inside loadComboBoxTemplate can raise
            ' modelCB_SelectedIndexChanged, which loads datasets and lists for that model; the
            ' steps below then reload them from the model's limit data.
            loadComboBoxTemplate()

            Dim selected_model As UserModelList = CType(modelCB.SelectedItem, UserModelList)
            If selected_model IsNot Nothing Then
                _modelDBSite = selected_model.model_db_site
                _modelDBID = selected_model.model_db_id
                _modelID = selected_model.model_id
            End If

            Cursor.Current = Cursors.WaitCursor

            Try

                ' A failure here is only displayed; init carries on with the limit data.
                loadStatusListView()

            Catch ex As Exception
                Debug.DisplayError(ex, "Status List Error")
            End Try

            Try
                _originalDS = New DataSet 'complete list of alarms and limits for asset
                _globalDS = New DataSet
                _modelAADS = New DataSet


                ' The multi-asset schema is reused as a model key: renaming asset_org_site and
                ' asset_id lets the single row carry model_db_site and model_id into getModelAA.
                Dim multi_select_dataset As DataSet = BelmemexDataset.GetMultiAssetDataset()
                multi_select_dataset.Tables("MultiAssetDataset").Columns("asset_org_site").ColumnName = "model_db_site"
                multi_select_dataset.Tables("MultiAssetDataset").Columns("asset_id").ColumnName = "model_id"
                Dim asset_dr As DataRow = multi_select_dataset.Tables("MultiAssetDataset").NewRow()
                asset_dr("model_db_site") = _modelDBSite
                asset_dr("model_id") = _modelID

                multi_select_dataset.Tables("MultiAssetDataset").Rows.Add(asset_dr)
                _originalDS = New DataSet()
                _modelAADS = PdO.getModelAA(multi_select_dataset)
                _originalDS = General.GetInnerDataSet(_modelAADS, "data_value")

                ' The check below asks for Asset_AA_Mlocs; DataTableCollection finds
                ' asset_aa_mlocs despite the letter case when only one such table exists, so the
                ' renamed user table passes it.
                If _originalDS.Tables.Contains("user_aa_mlocs") Then
                    'update aa_mloc table
                    _originalDS.Tables("user_aa_mlocs").TableName = "asset_aa_mlocs"
                End If

                ' With no such table, a template where ActiveAsset.lc_aa_local_as is 0 is fetched
                ' by ActiveAsset.lc_aa_tmp_id; otherwise an empty inner AA dataset is used, so the
                ' boxes show no stored values.
                If _originalDS.Tables("Asset_AA_Mlocs") Is Nothing Then
                    'not a local template
                    If ActiveAsset.lc_aa_local_as = 0 Then

                        Dim tmp_id_ds As New DataSet()
                        Dim user_tmp_dr As DataRow

                        tmp_id_ds.Tables.Add(New DataTable("q_belmemex_aa_user_by_tmp_id"))
                        tmp_id_ds.Tables("q_belmemex_aa_user_by_tmp_id").Columns.Add("user_g_aa_id", GetType(String))

                        user_tmp_dr = tmp_id_ds.Tables(0).NewRow

                        user_tmp_dr.Item("user_g_aa_id") = ActiveAsset.lc_aa_tmp_id
                        tmp_id_ds.Tables(0).Rows.Add(user_tmp_dr)


                        _modelAADS = PdO.getUserAAByTmpID(tmp_id_ds)
                        _originalDS = General.GetInnerDataSet(_modelAADS, "data_value")

                    Else

                        _originalDS = BelmemexDataset.GetAssetInnerAADataset()

                    End If

                End If
                ' The asset type id comes from the first row of _modelAADS's first table, so an
                ' empty result throws and takes the error path below.
                _globalDS = PdO.getGlobalAATemplate(_modelAADS.Tables(0).Rows(0).Item("belmemex_as_type_id"))
                ' AcceptChanges marks the loaded rows unchanged, so change tracking only sees
                ' edits made after loading.
                _originalDS.AcceptChanges()

            Catch Ex As Exception
                Debug.DisplayError(Ex, "Status List Error")
                ' _isPassed stays False on this path, so FormInitialize also disables Assign.
                okBtn.Enabled = False
                cancelBtn.Enabled = False
                MessageBox.Show(MultiLang.Translate("Unable to get warning settings data from database"), MultiLang.Translate("Model Warning Settings"), MessageBoxButtons.OK, MessageBoxIcon.Stop)
                Me.Cursor = Cursors.Default
                Exit Sub
            End Try


            Try
                ' A failure while building the tabs ends init the same way as a data failure.
                loadMotorSelectionTabs()
            Catch Ex As Exception
                Debug.DisplayError(Ex, "Section Error")
                okBtn.Enabled = False
                cancelBtn.Enabled = False
                MessageBox.Show(MultiLang.Translate("Unable to initialize warning settings"), MultiLang.Translate("Model Warning Settings"), MessageBoxButtons.OK, MessageBoxIcon.Stop)
                Me.Cursor = Cursors.Default
                Exit Sub
            End Try

            ' Reached only when every step above succeeded.
            _isPassed = True
            Cursor.Current = Cursors.AppStarting


        End If
    End Sub
    ''' <summary>
    ''' Relies on _listViewPtrList holding an entry, and loadTabPage only adds non-empty lists, so
    ''' Items(0) exists. Runs after init succeeds and after each model change.
    ''' </summary>
    Private Sub HighlightAndSelectFirstList()


        'Always highlight first list when  switching assets
        Dim new_listbox As ListView = _listViewPtrList.Item(0)
        new_listbox.[Select]()
        new_listbox.Items(0).Selected = True
        _currentlySelectedListView = new_listbox

        'respond to list item click
        Dim new_item As ListViewItem = _currentlySelectedListView.Items(_currentlySelectedListView.SelectedIndices(0))
        Dim ctag As ListViewTag = CType(new_item.Tag, ListViewTag)


        'load textbox values
        loadAAMLocTextBoxes(ctag.key, ctag.belmemex_eu_name, ctag.belmemex_as_sect_id)
        _currentlySelectedListViewKey = ctag.key

    End Sub
    ''' <summary>
    ''' Rebuilds the combo box from q_belmemex_model_list, then preselects the model whose
    ''' lc_aa_tmp_id matches the first row returned by GetModelListByAsset; without a match the
    ''' first model is chosen.
    ''' </summary>
    Private Sub loadComboBoxTemplate()

        Dim model_found As Boolean = False

        modelCB.Items.Clear()
        modelCB.DisplayMember = "Text"

        For Each row As DataRow In _modelListDS.Tables("q_belmemex_model_list").Rows

            Dim modelName As New UserModelList()
            ' Text is what the combo shows because DisplayMember is Text; columns read through
            ' CType must be non-null, while lc_by_agent_uuid uses ToString and so tolerates
            ' DBNull.
            modelName.Text = CType(row("user_tag_ident"), String)
            modelName.model_name = CType(row("user_tag_ident"), String)
            modelName.model_db_site = CType(row("model_db_site"), String)
            modelName.model_db_id = CType(row("model_db_id"), String)
            modelName.model_id = CType(row("model_id"), String)
            modelName.model_type_code = CType(row("as_type_code"), String)
            modelName.belmemex_asset_type = CType(row("belmemex_as_type_id"), String)
            modelName.belmemex_asset_type_name = CType(row("belmemex_as_type_name"), String)
            modelName.agent_uuid = row("lc_by_agent_uuid").ToString
            modelName.gmt_last_updated = CType(row("gmt_last_updated"), String)
            modelName.rstat_type_code = CType(row("rstat_type_code"), String)
            modelName.lc_aa_tmp_id = CType(row("lc_aa_tmp_id"), String)
            modelCB.Items.Add(modelName)

        Next
        Dim multi_select_dataset As DataSet
        Dim tmp_ds As DataSet
        If _isMulti Then
            ' Copying keeps the stored multi-select dataset untouched by the PdO call.
            multi_select_dataset = _multiSelectDS.Copy()
        Else
            multi_select_dataset = BelmemexDataset.GetMultiAssetDataset()
            Dim asset_dr As DataRow = multi_select_dataset.Tables("MultiAssetDataset").NewRow()
            asset_dr("asset_org_site") = _assetOrgSite
            asset_dr("asset_UUID") = _assetUUID
            multi_select_dataset.Tables("MultiAssetDataset").Rows.Add(asset_dr)
        End If

        tmp_ds = PdO.GetModelListByAsset(multi_select_dataset)

        'preselect model in combo box if active model or asset is running an AA.
        Dim active_model_tmp_id As String

        If tmp_ds.Tables(0).Rows.Count > 0 Then
            active_model_tmp_id = tmp_ds.Tables(0).Rows(0).Item("lc_aa_tmp_id")

            For l = 0 To modelCB.Items.Count - 1
                Dim candidate_model As UserModelList = CType(modelCB.Items(l), UserModelList)
                ' Both sides are trimmed, so padded ids such as "42 " and "42" match.
                If Trim(candidate_model.lc_aa_tmp_id) = Trim(active_model_tmp_id) Then

                    modelCB.SelectedIndex = l
                    model_found = True
                    Exit For

                End If

            Next


        End If

        ' With no models, OK and Assign are disabled and nothing is selected.
        If modelCB.Items.Count < 1 Then
            okBtn.Enabled = False
            assignBtn.Enabled = False

        Else

            If Not model_found Then
                ' Falls back to the first model; a change of index also raises the model change
                ' handler.
                modelCB.SelectedIndex = 0

            End If
            _currentlySelectedValues = modelCB.SelectedItem

        End If
    End Sub
    ''' <summary>
    ''' Keeps the first row for each belmemex_as_sect_id in source order: for sections A, B, A the
    ''' result holds A and B. The result has one table named section_by_asset_type with the same
    ''' schema.
    ''' </summary>
    Private Function RemoveDuplicateSections(ByVal section_asset_type_dataset As DataSet) As DataSet

        Dim rs As DataRow
        Dim section_rows() As DataRow
        Dim section_key As String
        Dim new_dataset As New DataSet

        ' Clone copies the schema only, so the result starts empty with the same column order,
        ' which copyDataRow depends on.
        new_dataset.Tables.Add(section_asset_type_dataset.Tables("section_by_asset_type").Clone)


        For Each row As DataRow In section_asset_type_dataset.Tables("section_by_asset_type").Rows

            section_key = CType(row.Item("belmemex_as_sect_id"), String)
            ' Searches only the rows already kept, so each section's first row wins and later
            ' duplicates are skipped.
            section_rows = new_dataset.Tables("section_by_asset_type").Select("belmemex_as_sect_id = '" & section_key & "'")
            'is new row is in table already
            If section_rows.Length < 1 Then

                rs = new_dataset.Tables("section_by_asset_type").NewRow
                copyDataRow(row, rs)
                new_dataset.Tables("section_by_asset_type").Rows.Add(rs)

            End If

        Next
        Return new_dataset
    End Function
    ''' <summary>
    ''' Copies values by column position through ItemArray, so both rows must share the same column
    ''' order.
    ''' </summary>
    Private Sub copyDataRow(ByVal row_to_copy As DataRow, ByRef new_row As DataRow)

        new_row.ItemArray = row_to_copy.ItemArray

    End Sub
    ''' <summary>
    ''' Only sets _AARight; outside user-asset-view mode the agent rights decide it.
    ''' </summary>
    Private Sub checkRights()

        'check user rights
        If UI.activeSelection.appMode <> AppMode.APPMODE_USERASSETVIEW Then


            _AARight = UI.activeselection.agentrights.checkRights(agentRightsEnum.AA_WARNING_SETTINGS)

        Else
            'always allow user AA modification for their own asset
            _AARight = True

        End If

    End Sub


    ''' <summary>
    ''' Puts all eight limit boxes in the same read-only state; the combo box can only be disabled
    ''' here, never re-enabled.
    ''' </summary>
    Private Sub disableUserInput(ByVal set_read_only As Boolean, ByVal set_combo_box_read_only As Boolean)

        'are warning settings tag textboxes?
        Me.TextBoxAlertBelow2.ReadOnly = set_read_only
        Me.TextBoxAlarmBelow6.ReadOnly = set_read_only

        Me.TextBoxAlertAbove1.ReadOnly = set_read_only
        Me.TextBoxAlarmAbove5.ReadOnly = set_read_only

        Me.TextBoxAlertBelowPercent4.ReadOnly = set_read_only
        Me.TextBoxAlarmBelowPercent8.ReadOnly = set_read_only

        Me.TextBoxAlertAbovePercent3.ReadOnly = set_read_only
        Me.TextBoxAlarmAbovePercent7.ReadOnly = set_read_only

        If set_combo_box_read_only = True Then
            Me.modelCB.Enabled = False


        End If
    End Sub
    ''' <summary>
    ''' Builds one ListView for the tab page, its column as wide as the tab control minus 20 pixels,
    ''' single-select, full-row selection and no header. A list with no points is still placed on
    ''' the page but not added to _listViewPtrList.
    ''' </summary>
    Private Sub loadTabPage(ByRef new_tab_page As TabPage, ByVal belmemex_as_sect_id As String, ByVal belmemex_tech_class_id As String)


        Dim new_list_view As New ListView

        ColumnHeader1 = New ColumnHeader
        ColumnHeader1.Width = Me.TabControlMotorSection.Width - 20
        new_list_view.Columns.AddRange(New ColumnHeader() {Me.ColumnHeader1})

        ' HideSelection False keeps the selected point highlighted while focus is elsewhere.
        new_list_view.HideSelection = False
        new_list_view.Anchor = CType(((AnchorStyles.Top Or AnchorStyles.Bottom) Or AnchorStyles.Left) Or AnchorStyles.Right, AnchorStyles)

        new_list_view.BorderStyle = BorderStyle.FixedSingle
        new_list_view.Dock = DockStyle.Fill

        new_list_view.View = View.Details
        new_list_view.FullRowSelect = True
        new_list_view.HeaderStyle = ColumnHeaderStyle.None
        new_list_view.MultiSelect = False

        ' Click and KeyUp both route to processEvent, so mouse and keyboard selection load the
        ' same limits.
        AddHandler new_list_view.Click, AddressOf Me.listViewNew_Click
        AddHandler new_list_view.KeyUp, AddressOf Me.listViewNew_KeyUp
        addTestPointsToListView(new_list_view, belmemex_as_sect_id, belmemex_tech_class_id)

        If new_list_view.Items.Count > 0 Then _listViewPtrList.Add(new_list_view)

        new_tab_page.Dock = DockStyle.Fill
        new_tab_page.Controls.Add(new_list_view)

    End Sub
    ''' <summary>
    ''' Lists the template points for one section and tech class, sorted by ordering_seq; each tag
    ''' carries the base type id as key, the section and the unit name that loadAAMLocTextBoxes
    ''' needs.
    ''' </summary>
    Private Sub addTestPointsToListView(ByRef listViewNew As ListView, ByVal belmemex_as_sect_id As String, ByVal belmemex_tech_class_id As String)


        Dim newitem As ListViewItem
        Dim new_tag As ListViewTag


        listViewNew.Items.Clear()

        For Each row As DataRow In _globalDS.Tables("q_belmemex_aa_mlocs_grp_by_asset_type").Select("belmemex_as_sect_id = '" & belmemex_as_sect_id & "' and belmemex_tech_class_id = '" & belmemex_tech_class_id & "'", "ordering_seq")

            newitem = New ListViewItem(row.Item("display").ToString())
            new_tag = Nothing
            new_tag.key = CType(row.Item("belmemex_mloc_base_type_id"), String)
            new_tag.belmemex_as_sect_id = belmemex_as_sect_id

            ' A null unit becomes an empty string so the tag always holds a String.
            If row.Item("belmemex_eu_name") Is DBNull.Value Then

                new_tag.belmemex_eu_name = ""

            Else
                new_tag.belmemex_eu_name = CType(row.Item("belmemex_eu_name"), String)

            End If

            newitem.Tag = new_tag
            listViewNew.Items.Add(newitem)

        Next
    End Sub
    ''' <summary>
    ''' For each template row of the point's base type and section, the first stored row with the
    ''' same mloc id, section and calc type supplies the value. Calc types 1 to 8 map one-to-one to
    ''' the eight boxes; only 1, 2, 5 and 6 set a unit label.
    ''' </summary>
    Private Sub loadAAMLocTextBoxes(ByVal belmemex_mloc_base_type_id As String, ByVal belmemex_eu_name As String, ByVal belmemex_as_sect_id As String)


        Dim aa_mloc_rows() As DataRow = _globalDS.Tables("q_belmemex_aa_mlocs_by_belmemex_global").Select("belmemex_mloc_base_type_id = '" & belmemex_mloc_base_type_id & "' and belmemex_as_sect_id = '" & belmemex_as_sect_id & "'")
        Dim calc_row As DataRow
        Dim calc_rows() As DataRow

        'reset text boxes
        TextBoxAlertAbove1.Text = ""
        TextBoxAlertBelow2.Text = ""
        TextBoxAlertAbovePercent3.Text = ""
        TextBoxAlertBelowPercent4.Text = ""
        TextBoxAlarmAbove5.Text = ""
        TextBoxAlarmBelow6.Text = ""
        TextBoxAlarmAbovePercent7.Text = ""
        TextBoxAlarmBelowPercent8.Text = ""


        ' Tags are cleared too, so a box with no template row for this point keeps no tag from the
        ' previous point.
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

        For Each mloc_row As DataRow In aa_mloc_rows

            ' A new tag per template row, so each box receives its own pair of rows.
            Dim calc_tag As New TextBoxTag
            calc_rows = _originalDS.Tables(0).Select("belmemex_mloc_id = '" & mloc_row.Item("belmemex_mloc_id") & "' and belmemex_as_sect_id = '" & belmemex_as_sect_id & "' and calc_type_id = '" & mloc_row.Item("calc_type") & "'")
            Dim local_value As Single = 0
            If calc_rows.Length > 0 Then
                calc_row = calc_rows(0)
                ' Example: a stored value of 12.5 is parsed into a Single and later written to the
                ' matching box; with no stored row local_value stays 0 but the box is left empty
                ' instead.
                local_value = MultiLang.ParseNumberToInvariantCulture(calc_row.Item("value"))

            Else
                calc_row = Nothing
            End If


            ' A later template row with the same calc type overwrites the earlier box and tag;
            ' calc types outside 1 to 8 match no case and are ignored.
            Select Case mloc_row.Item("calc_type").ToString

                Case "1"

                    If calc_row Is Nothing Then
                        Me.TextBoxAlertAbove1.Text = ""

                    Else
                        Me.TextBoxAlertAbove1.Text = local_value
                    End If

                    calc_tag.RowGlobal = mloc_row
                    calc_tag.RowAsset = calc_row
                    Me.TextBoxAlertAbove1.Tag = calc_tag
                    If belmemex_eu_name Is DBNull.Value Then
                        Me.LabelEu1.Text = ""
                    Else
                        Me.LabelEu1.Text = belmemex_eu_name
                    End If
                Case "2"
                    If calc_row Is Nothing Then
                        Me.TextBoxAlertBelow2.Text = ""

                    Else
                        Me.TextBoxAlertBelow2.Text = local_value
                    End If

                    calc_tag.RowGlobal = mloc_row
                    calc_tag.RowAsset = calc_row
                    Me.TextBoxAlertBelow2.Tag = calc_tag
                    If belmemex_eu_name Is DBNull.Value Then
                        Me.LabelEu2.Text = ""
                    Else
                        Me.LabelEu2.Text = belmemex_eu_name
                    End If
                Case "3"

                    If calc_row Is Nothing Then
                        Me.TextBoxAlertAbovePercent3.Text = ""

                    Else
                        Me.TextBoxAlertAbovePercent3.Text = local_value
                    End If

                    calc_tag.RowGlobal = mloc_row
                    calc_tag.RowAsset = calc_row
                    Me.TextBoxAlertAbovePercent3.Tag = calc_tag
                ' The percent cases 3, 4, 7 and 8 set no unit label.
                Case "4"
                    If calc_row Is Nothing Then
                        Me.TextBoxAlertBelowPercent4.Text = ""

                    Else
                        Me.TextBoxAlertBelowPercent4.Text = local_value
                    End If

                    calc_tag.RowGlobal = mloc_row
                    calc_tag.RowAsset = calc_row
                    Me.TextBoxAlertBelowPercent4.Tag = calc_tag

                Case "5"
                    If calc_row Is Nothing Then
                        Me.TextBoxAlarmAbove5.Text = ""

                    Else
                        Me.TextBoxAlarmAbove5.Text = local_value
                    End If
                    If belmemex_eu_name Is DBNull.Value Then
                        Me.LabelEu5.Text = ""
                    Else
                        Me.LabelEu5.Text = belmemex_eu_name
                    End If

                    calc_tag.RowGlobal = mloc_row
                    calc_tag.RowAsset = calc_row
                    Me.TextBoxAlarmAbove5.Tag = calc_tag
                Case "6"
                    If calc_row Is Nothing Then
                        Me.TextBoxAlarmBelow6.Text = ""

                    Else
                        Me.TextBoxAlarmBelow6.Text = local_value
                    End If
                    If belmemex_eu_name Is DBNull.Value Then
                        Me.LabelEu6.Text = ""
                    Else
                        Me.LabelEu6.Text = belmemex_eu_name
                    End If

                    calc_tag.RowGlobal = mloc_row
                    calc_tag.RowAsset = calc_row
                    Me.TextBoxAlarmBelow6.Tag = calc_tag

                Case "7"
                    If calc_row Is Nothing Then
                        Me.TextBoxAlarmAbovePercent7.Text = ""

                    Else
                        Me.TextBoxAlarmAbovePercent7.Text = local_value
                    End If

                    calc_tag.RowGlobal = mloc_row
                    calc_tag.RowAsset = calc_row
                    Me.TextBoxAlarmAbovePercent7.Tag = calc_tag
                Case "8"
                    If calc_row Is Nothing Then
                        Me.TextBoxAlarmBelowPercent8.Text = ""

                    Else
                        Me.TextBoxAlarmBelowPercent8.Text = local_value
                    End If

                    calc_tag.RowGlobal = mloc_row
                    calc_tag.RowAsset = calc_row
                    Me.TextBoxAlarmBelowPercent8.Tag = calc_tag
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Reloads everything for the chosen model: datasets are cleared, user AA data is fetched by
    ''' the model's lc_aa_tmp_id, and a missing User_AA_Mlocs table is replaced by an empty user
    ''' inner AA dataset. Any failure, including no selected item, shows a message and can leave the
    ''' datasets Nothing.
    ''' </summary>
    Private Sub modelCB_SelectedIndexChanged(sender As Object, e As EventArgs) Handles modelCB.SelectedIndexChanged

        Cursor.Current = Cursors.WaitCursor

        Try
            Dim new_model As New UserModelList
            new_model = CType(modelCB.SelectedItem, UserModelList)

            'clear dataset
            _modelAADS = Nothing
            _originalDS = Nothing
            _globalDS = Nothing


            ' The prepared dataset for GetUserAAByTmpID supplies the input table and its
            ' user_g_aa_id column.
            Dim multi_dataset As DataSet = BelmemexDataset.GetMultiDataSetForPDOCall("GetUserAAByTmpID")
            Dim row As DataRow = multi_dataset.Tables("GetUserAAByTmpID").NewRow()
            row("user_g_aa_id") = new_model.lc_aa_tmp_id
            multi_dataset.Tables("GetUserAAByTmpID").Rows.Add(row)
            _modelAADS = PdO.getUserAAByTmpID(multi_dataset)
            _originalDS = General.GetInnerDataSet(_modelAADS, "data_value")

            If _originalDS.Tables("User_AA_Mlocs") Is Nothing Then
                _originalDS = BelmemexDataset.GetUserInnerAADataset()
            End If
            ' The template is chosen by the model's own asset type id, not by the asset's type
            ' code.
            _globalDS = PdO.getGlobalAATemplate(new_model.belmemex_asset_type)
            _currentlySelectedValues = new_model 'save pointer for cancel
            loadMotorSelectionTabs()
            HighlightAndSelectFirstList()

        Catch Ex As Exception

            Debug.DisplayError(Ex, "Model warning settings index change")
            MessageBox.Show(MultiLang.Translate("An error occurred while trying to initialize form"), MultiLang.Translate("Form initialize"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        End Try
        Cursor.Current = Cursors.AppStarting


    End Sub
    ''' <summary>
    ''' Bound to the Cancel button: closes without calling setAssetReferenceToModel.
    ''' </summary>
    Private Sub ButtonApply_Click(sender As Object, e As EventArgs) Handles cancelBtn.Click

        Me.Close()

    End Sub
    ''' <summary>
    ''' OK makes the same call as Assign below, then closes; Assign keeps the form open.
    ''' </summary>
    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles okBtn.Click

        Cursor.Current = Cursors.WaitCursor
        setAssetReferenceToModel()
        Cursor.Current = Cursors.AppStarting

        Me.Close()
    End Sub
    Private Sub assignBtn_Click(sender As Object, e As EventArgs) Handles assignBtn.Click

        Cursor.Current = Cursors.WaitCursor
        setAssetReferenceToModel()
        Cursor.Current = Cursors.AppStarting

    End Sub

    ''' <summary>
    ''' Shows the first point of the first ListView on the newly selected tab, like
    ''' HighlightAndSelectFirstList; sender is used late-bound as a TabControl, and with no tabs
    ''' nothing happens. The selected tab is expected to hold a ListView with at least one item.
    ''' </summary>
    Private Sub TabControlTech_SelectedIndexChanged(sender As Object, e As EventArgs)

        Dim selected_list As ListView = Nothing
        If sender.tabcount < 1 Then
            Exit Sub


        Else

            For Each ctrl_object In sender.SelectedTab.Controls

                If TypeOf ctrl_object Is ListView Then
                    selected_list = CType(ctrl_object, ListView)
                    Exit For
                End If
            Next

        End If
        'Always highlight first list when  switching assets
        selected_list.[Select]()
        selected_list.Items(0).Selected = True
        _currentlySelectedListView = selected_list

        'respond to list item click
        Dim new_item As ListViewItem = _currentlySelectedListView.Items(_currentlySelectedListView.SelectedIndices(0))
        Dim ctag As ListViewTag = CType(new_item.Tag, ListViewTag)


        'load textbox values
        loadAAMLocTextBoxes(ctag.key, ctag.belmemex_eu_name, ctag.belmemex_as_sect_id)
        _currentlySelectedListViewKey = ctag.key
    End Sub
    Private Sub listViewNew_KeyUp(sender As Object, e As KeyEventArgs)

        processEvent(sender)

    End Sub
    Private Sub listViewNew_Click(sender As Object, e As EventArgs)

        processEvent(sender)

    End Sub
    ''' <summary>
    ''' Shared by Click and KeyUp, so moving the selection with the keyboard also reloads the boxes.
    ''' With no selected item it does nothing.
    ''' </summary>
    Private Sub processEvent(sender As Object)

        If CType(sender, ListView).SelectedIndices.Count = 0 Then
            Exit Sub
        End If
        ' Determine which ListView controls' item displays is selected
        _currentlySelectedListView = CType(sender, ListView)

        ' Get the row that that represents the selected item.
        Dim new_item As ListViewItem = _currentlySelectedListView.Items(_currentlySelectedListView.SelectedIndices(0))
        Dim ctag As ListViewTag = CType(new_item.Tag, ListViewTag)
        ' Updates the current list and key the same way as the tab handler and
        ' HighlightAndSelectFirstList, so every entry point leaves the same shared state.
        loadAAMLocTextBoxes(ctag.key, ctag.belmemex_eu_name, ctag.belmemex_as_sect_id)
        _currentlySelectedListViewKey = ctag.key

    End Sub

End Class
End Namespace
