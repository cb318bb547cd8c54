' Acts as a single shared entry point through which the host application runs asset-manager
' features. setUiRef builds one ReferenceObjects from the host form and hands it to a form
' displayer and to the model, asset, segment, search, warning-setting and test objects. Most
' members just forward to one of these. SiteChange, AssetChange and SegmentChange broadcast a
' selection change to the host UI while _inUpdate is set, then run the matching notification
' method. That method moves the site navigator and updates whichever dependent forms are open.
' Asset notifications skip repeats by comparing the current selection against _lastSelection.
Imports ZenroLin.General
Imports ZenroLin.Simplified
Imports System.Windows.Forms

Imports FarPoint.Win.Spread

Imports AssetManager.belmemex.assetmanager

Imports ZenroLin.General.ActionTypes
Imports ZenroLin.Simplified.Models

Imports belmemex.util

Namespace belmemex.assetmanager
''' <summary>
''' Public interface for the belmemexAssetsCom com component.
''' New calls can be placed in this file
''' </summary>
''' <remarks></remarks>

Public Class AssetInterface

    '========================================================
    '  GetInstance
    '========================================================
    'Member variable that holds the singleton instance
    Private Shared myInstance As AssetInterface
    '  The GetInstance method returns the singleton class instance
    Friend Shared Function GetInstance() As AssetInterface
        ' Created on the first call, and every later call returns the same object. The fields set
        ' by setUiRef are therefore seen by all callers, including forms handed this instance
        ' through setAssetInterface.
        If myInstance Is Nothing Then myInstance = New AssetInterface
        Return myInstance
    End Function
    '========================================================

    Public WriteOnly Property setLocation() As String
        Set(ByVal Value As String)
            ' Only stored here; getAssetHealthLevelForm passes it to each asset-health form it
            ' builds.
            _assemblyLocation = Value
        End Set
    End Property
    Public Sub setpdoRef(ByRef pdo_ref As Object)
        ' A value set here is replaced by _refs.Pdo when setUiRef runs, so the order of the two
        ' calls decides which data object is used.
        _pdo = pdo_ref
    End Sub
    Public Sub setUiRef(ByRef ui_form As Form)
        _ui = ui_form
        ' Everything below depends on _refs. One ReferenceObjects built from the host form is
        ' shared by the form displayer and every feature object, so they all see the same active
        ' selection and data object. The other members dereference these fields, so this must run
        ' before them.
        _refs = ReferenceObjects.CreateReferenceObject(_ui)
        _formDisplayer = New FormDisplayer(_refs)
        ' _pdo and _azureBus are taken from _refs, overwriting anything passed earlier through
        ' setpdoRef.
        _pdo = _refs.Pdo
        _azureBus = _refs.AzureBus

        ' Each feature object receives the same _refs instance; most Friend members of this class
        ' forward straight to one of them.
        _models = New models.Models(_refs)
        _assets = New assets.Assets(_refs)
        _segments = New segments.Segments(_refs)
        _search = New search.Search(_refs)
        _warningSettings = New alertalarm.WarningSettings(_refs)
        _testSelection = New tests.TestSelection(_refs)
        _testHistory = New tests.TestHistory(_refs)
        _eacTestHistory = New tests.EACTestHistory(_refs)
    End Sub

    Friend Sub importPDPFromDrag(ByVal pdp_full_path() As String)
        Try
            ' The import is forwarded to the host form by method name through a late-bound call.
            ' Any exception is caught and dropped, so a failed import shows no message from here.
            _ui.executeMethod("pdmapdpdragdrop", "DataSync", pdp_full_path)
        Catch exception As Exception

        End Try
    End Sub

    Friend Sub assetSummary(ByVal is_showing As Boolean, ByVal Optional is_loading As Boolean = False)
        ' Forwards both flags to _assets.Summary; is_loading defaults to False.
        _assets.Summary(is_showing, is_loading)
    End Sub
    Friend Sub siteCondition(ByVal Optional is_tree_loading As Boolean = False)
        _formDisplayer.SiteCondition(is_tree_loading)
    End Sub

    Friend Sub showMtapConfiguration()
        _formDisplayer.MTapConfiguration()
    End Sub
    ''' <summary>
    ''' Sets the checked, visible and enabled state of the three warning-assignment menu items for
    ''' the selected asset or assets. Items are matched by their name property, so the order of
    ''' menu_item_ref_array_list does not matter, and Nothing entries or unnamed items are skipped.
    ''' Any exception is logged and reported to the user as an alarm-setting error.
    ''' </summary>
    Friend Sub setAssetManagerCheckBoxes(ByRef menu_item_ref_array_list As Object)


        Dim assign_to_asset_menu_item


        Dim assign_to_global_menu_item


        Dim assign_to_model_menu_item

        Try

            ' Only asset selections have assignment menus to update; site and segment selections
            ' return with every item untouched.
            If activeSelection.NodeType <> "asset" Then Exit Sub
            Dim i As Integer
            For i = 0 To menu_item_ref_array_list.length - 1
                If menu_item_ref_array_list(i) Is Nothing Then Continue For
                If menu_item_ref_array_list(i).name Is Nothing Then Continue For
                Select Case menu_item_ref_array_list(i).name.ToString
                    Case "assigntoasset"
                        assign_to_asset_menu_item = menu_item_ref_array_list(i)
                    Case "assigntoglobal"
                        assign_to_global_menu_item = menu_item_ref_array_list(i)
                    Case "assigntomodel"
                        assign_to_model_menu_item = menu_item_ref_array_list(i)
                End Select
            Next

            ' The model item is enabled outright for internal or development runs. Otherwise the
            ' host's checkComponentAccess result decides whether it is enabled.
            If _ui.IsInternal Or _ui.DevelopmentMode Then
                assign_to_model_menu_item.enabled = True
            Else
                assign_to_model_menu_item.enabled = _ui.checkComponentAccess(4)
            End If
            Dim as_in_ident As String
            Dim as_in_id As String
            as_in_ident = ""
            as_in_id = ""
            ' are_aas_consistent starts True and turns False at the first row whose code differs
            ' from the first row's code. is_model_assigned turns True if any row it reads reports
            ' a created model.
            Dim are_aas_consistent As Boolean = True
            Dim is_model_assigned As Boolean = False
            Dim multi_asset_ds_in As DataSet
            ' Both branches produce a dataset in the MultiAssetDataset layout for
            ' GetAssetAssignmentSummaryList. Multi-select works on a Copy, so the selection's own
            ' dataset is not altered. A single selection builds a one-row dataset from the active
            ' asset's site and UUID.
            If activeSelection.isMultiSelectMode Then
                If isFieldTesterLocal() Then
                    ' Field Tester Local refuses multi-select before any server call. The menu
                    ' items are left as found, apart from the model item's enabled state set just
                    ' above.
                    MessageBox.Show(MultiLang.TranslateFormat("Multi-select is not allowed in Field Tester Local.{0}Please select a single motor and try again.", Environment.NewLine), MultiLang.Translate("Assign Warning Settings"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
                multi_asset_ds_in = activeSelection.UIMultiSelectionDataSet.Copy
            Else
                multi_asset_ds_in = BelmemexDataset.GetMultiAssetDataset
                Dim dr As DataRow = multi_asset_ds_in.Tables("MultiAssetDataset").NewRow
                dr("asset_org_site") = _refs.ActiveAsset.asset_org_site
                dr("asset_UUID") = _refs.ActiveAsset.asset_UUID
                multi_asset_ds_in.Tables("MultiAssetDataset").Rows.Add(dr)
            End If
            Dim multi_asset_ds_out As DataSet
            multi_asset_ds_out = _pdo.GetAssetAssignmentSummaryList(multi_asset_ds_in)
            ' Each row is reduced to a code: "0" checks the global item, "1" the asset item and
            ' "2" the model item. With local_aa "0", warning_assignment_index "1" gives "0", "2"
            ' or "3" gives "2", and anything else gives "1". Any other local_aa gives "1".
            ' Example: two rows with local_aa "0" and indexes "1" then "3" give "0" then "2", so
            ' the loop stops with the codes inconsistent.
            For i = 0 To multi_asset_ds_out.Tables(0).Rows.Count - 1
                If multi_asset_ds_out.Tables(0).Rows(i).Item("lc_model_created") = "1" Then
                    is_model_assigned = True
                End If
                If multi_asset_ds_out.Tables(0).Rows(i).Item("local_aa") = "0" Then
                    Select Case multi_asset_ds_out.Tables(0).Rows(i).Item("warning_assignment_index").ToString
                        Case "1"
                            as_in_id = "0"
                        Case "2", "3"
                            as_in_id = "2"
                        Case Else
                            as_in_id = "1"
                    End Select
                Else
                    as_in_id = "1"
                End If
                ' The first row fixes as_in_ident, and the loop exits at the first row that
                ' disagrees. is_model_assigned therefore reflects only the rows up to and
                ' including that one.
                If as_in_ident = "" Then
                    as_in_ident = as_in_id
                Else
                    If as_in_ident <> as_in_id Then
                        are_aas_consistent = False
                        Exit For
                    End If
                End If
            Next

            ' A created model hides the global item. The Field Tester Local and segment checks
            ' below may still override this visibility.
            If is_model_assigned Then
                assign_to_global_menu_item.visible = False
            Else
                assign_to_global_menu_item.visible = True
            End If

            ' In Field Tester Local only the first summary row is read, and an lc_aa_tmp_id of "1"
            ' hides both the global and model items. The inner Try keeps a missing row or column
            ' from aborting the rest of the method.
            If isFieldTesterLocal() Then
                Try
                    If multi_asset_ds_out.Tables(0).Rows(0).Item("lc_aa_tmp_id") = "1" Then
                        assign_to_global_menu_item.visible = False
                        assign_to_model_menu_item.visible = False
                    ElseIf multi_asset_ds_out.Tables(0).Rows(0).Item("warning_assignment_index").ToString() = "2" OrElse multi_asset_ds_out.Tables(0).Rows(0).Item("warning_assignment_index").ToString() = "3" Then
                        assign_to_global_menu_item.visible = False
                        assign_to_model_menu_item.visible = True
                    Else
                        assign_to_global_menu_item.visible = True
                        assign_to_model_menu_item.visible = False
                    End If
                Catch ex As Exception
                End Try
            End If

            Dim as_in As DataSet
            ' This check applies when the active selection has a segment UUID and getEAMOnSegment
            ' returns rows for it. In that case a first summary row with local_aa "1" hides the
            ' global and model items, overriding the visibility set above.
            If _refs.ActiveSelection.segment.segment_uuid IsNot Nothing Then
                as_in = _pdo.getEAMOnSegment(_refs.ActiveSelection.segment.segment_uuid)
                If as_in.Tables(0).Rows.Count > 0 Then
                    If multi_asset_ds_out.Tables(0).Rows(0).Item("local_aa") = "1" Then
                        assign_to_global_menu_item.visible = False
                        assign_to_model_menu_item.visible = False
                    End If
                End If
            End If

            ' Exactly one item ends up checked only when every row read agreed. Disagreement, or
            ' an empty result that leaves as_in_ident as "", clears all three items.
            If are_aas_consistent Then

                Select Case as_in_ident
                    Case "0"
                        assign_to_global_menu_item.Checked = True
                        assign_to_asset_menu_item.Checked = False
                        assign_to_model_menu_item.Checked = False
                    Case "1"
                        assign_to_asset_menu_item.Checked = True
                        assign_to_global_menu_item.Checked = False
                        assign_to_model_menu_item.Checked = False
                    Case "2"
                        assign_to_model_menu_item.Checked = True
                        assign_to_asset_menu_item.Checked = False
                        assign_to_global_menu_item.Checked = False
                    Case Else

                        assign_to_global_menu_item.Checked = False
                        assign_to_asset_menu_item.Checked = False
                        assign_to_model_menu_item.Checked = False
                End Select
            Else
                assign_to_global_menu_item.Checked = False
                assign_to_asset_menu_item.Checked = False
                assign_to_model_menu_item.Checked = False
            End If
            ' Reached only when nothing above threw, so the asset item is made visible on every
            ' successful pass.
            assign_to_asset_menu_item.visible = True

        Catch ex As Exception
            Debug.DisplayError(ex)
            MessageBox.Show(MultiLang.Translate("Error in checking default alarm setting"), MultiLang.Translate("Alarm Template"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Friend Sub setAssetManagerWarningSettings(ByRef menu_item_ref_array_list As Object)
        _warningSettings.EnableDisableViewingMenuForSelectedAsset(menu_item_ref_array_list)
    End Sub
    Friend Sub showSiteNavigator(ByVal Optional is_initial_start As Boolean = False)
        _formDisplayer.SiteNavigator(is_initial_start)
    End Sub

    Friend Sub ShowDefaultStartupForms()
        _formDisplayer.DefaultStartupForms()
    End Sub

    ''' <summary>
    ''' Builds an asset-health form for display_mode and registers it in two places:
    ''' clsFormRef.FormAssetHealth and the host's open-form list, keyed by the form's hash code. The
    ''' filter values are set before formInitialize so they are in place when it runs. health_level
    ''' defaults to Nothing, which for an Integer is 0.
    ''' </summary>
    Friend Function getAssetHealthLevelForm(ByVal display_mode As Integer, ByVal Optional site_code As String = "", ByVal Optional health_level As Integer = Nothing, ByVal Optional health_name As String = "", ByVal Optional get_eam_linked_assets_only As Boolean = False) As Form
        Dim form_ref As FormAssetHealth

        form_ref = New FormAssetHealth(_refs)
        clsFormRef.FormAssetHealth = form_ref
        form_ref.site_code = site_code
        form_ref.health_level = health_level
        form_ref.health_name = health_name
        form_ref.eam_linked_assets_only = get_eam_linked_assets_only
        form_ref.setLocation = _assemblyLocation
        form_ref.formInitialize(display_mode)
        form_ref.Text = MultiLang.TranslateFormat("{0}: {1}                                         Site Name: ", form_ref.Text, health_name, activeSelection.site.site_name)
        _ui.openFormData.addForm(form_ref.GetHashCode(), "Asset Health", form_ref)
        Return form_ref
    End Function
    Friend Sub manageTemplates()
        _warningSettings.ManageTemplates()
    End Sub
    Sub UpdateTreeNodeAlertAlarmSettings(asset_list_dataset As DataSet)

    End Sub
    ''' <summary>
    ''' Re-reads the changed node and pushes asset data to the open MDI children. It then moves the
    ''' site navigator's selection to the node's parent segment. Any error is logged, and the user
    ''' is told to close and reopen the tree.
    ''' </summary>
    Sub UpdateTreeNode(node_type As String, node_uuid As String, original_site As String, Optional as_db_site As String = "", Optional as_db_id As String = "", Optional as_type_code As String = "")
        Dim segment_site_parent As String = ""
        Dim segment_uuid_parent As String = ""
        Try

            Select Case node_type

                Case "asset"

                    Dim asset_summary_dataset As DataSet
                    asset_summary_dataset = _pdo.getAssetDataSet(node_uuid, as_db_site, as_db_id, as_type_code)
                    ' The parent segment comes from the first asset_on_segment row. An empty table
                    ' throws here, and the outer handler takes over.
                    segment_site_parent = asset_summary_dataset.Tables("asset_on_segment").Rows(0).Item("segment_site")
                    segment_uuid_parent = asset_summary_dataset.Tables("asset_on_segment").Rows(0).Item("segment_uuid").ToString


                    ' Loop through all of the form controls.
                    Dim CurrentForm As Object
                    ' Each MDI child is called late-bound. A form without updateAssetInfo throws;
                    ' the error is logged and the loop moves on to the next form.
                    For Each CurrentForm In _ui.MdiChildren
                        Try
                            CurrentForm.updateAssetInfo(node_uuid, original_site, as_db_site, as_db_id, as_type_code, asset_summary_dataset)
                        Catch ex As Exception
                            Debug.DisplayError(ex, "if this form is not related to asset it should not have this call in it")
                        End Try
                    Next

                Case "segment"

                    Dim segment_dataset As DataSet = _pdo.getSegment(node_uuid)
                    Dim segment_parent_list_dataset As DataSet = _pdo.getBelmeMexSegmentParentsList(original_site, node_uuid)
                    Dim select_count As Integer
                    ' Select() with no filter returns every row, and the segment_uuid of the last
                    ' row becomes the parent. Example: with three rows, row index 2 is used. With
                    ' no rows, assigning the Integer 0 to the String gives "0".
                    select_count = segment_parent_list_dataset.Tables("segment").Select.Length
                    Dim segment_uuid As String
                    If select_count < 1 Then
                        segment_uuid = 0
                    Else
                        segment_uuid = (segment_parent_list_dataset.Tables("segment").Select()(select_count - 1)).Item("segment_uuid").ToString
                    End If
                    ' For a segment, the parent is looked up in the same site, so original_site is
                    ' reused as the parent's site.
                    segment_site_parent = original_site
                    segment_uuid_parent = segment_uuid
            End Select
            ' This runs for every node_type. For types other than asset and segment, both parent
            ' values reach the navigator as "".
            If clsFormRef.FormSiteNavigator Is Nothing = False Then
                Dim form_site_navigator As FormSiteNavigator
                form_site_navigator = clsFormRef.FormSiteNavigator
                form_site_navigator.UpdateSelection(TagDataTreeList.itemTypes.segment, True, False, segment_site_parent, segment_uuid_parent)
                form_site_navigator = Nothing
            End If
        Catch ex As Exception
            Debug.DisplayError(ex)
            MessageBox.Show(MultiLang.Translate("Error refreshing tree, please close the tree then re-open it."), MultiLang.Translate("Updating Tree"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Sub assignWarningsToAsset()
        _warningSettings.AssignToAsset()
    End Sub
    Sub assignWarningsToAsset(ByVal asset_org_site As String, asset_UUID As String, as_db_site As String, as_db_id As String, as_type_code As String)
        _warningSettings.AssignToAsset(asset_org_site, asset_UUID, as_db_site, as_db_id, as_type_code)
    End Sub

    Friend Sub ShowSimpleSearchOptions()
        _search.SimpleSearchOptions()
    End Sub

    Friend Sub showSearchAtStartup()
        _search.SearchAtStartup()
    End Sub

    ''' <summary>
    ''' Returns the configured default site code only if it matches a site_code in the current site
    ''' list. No match, an empty list or any exception gives "". Only the first StationTester row of
    ''' the preferences is read.
    ''' </summary>
    Friend Function GetDefaultSite() As String
        Try
            Dim system_preferences As SystemPreferencesDS = _ui.SystemPreferences
            Dim site_list As DataSet = _pdo.getSitesList()

            For Each row As DataRow In site_list.Tables(0).Select()
                If row("site_code") = system_preferences.StationTester.Item(0).DefaultSiteCode Then
                    Return system_preferences.StationTester.Item(0).DefaultSiteCode
                End If
            Next


        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
        Return ""
    End Function

    Friend Sub showSearch()
        _search.Basic()
    End Sub

    Friend Sub showAdvancedSearch()
        _search.Advanced()
    End Sub

    Sub templateWarningSettingsAsset()
        _warningSettings.AssetTemplate()
    End Sub
    Sub templateWarningSettingsAsset(as_db_site As String, as_db_id As String, as_type_code As String, calling_test_history_form As Object, asset_uuid As String, asset_org_site As String, asset_name As String)
        _warningSettings.AssetTemplate(as_db_site, as_db_id, as_type_code, calling_test_history_form, asset_uuid, asset_org_site, asset_name)
    End Sub

    ''' <summary>
    ''' Shared guard: in multi-select mode it warns and returns False, otherwise it returns True. It
    ''' does not look at the node type.
    ''' </summary>
    Private Function AssertSingleAssetIsSelected() As Boolean
        If activeSelection.isMultiSelectMode Then
            InformUser.Warning(MultiLang.Translate("Please Select only ONE Asset."), MultiLang.Translate("Asset Selection"))
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Requires a single selection whose node type is "asset". It then asks the server whether the
    ''' asset still exists before opening the nameplate editor for the active asset.
    ''' </summary>
    Friend Sub editNamePlate()
        If Not AssertSingleAssetIsSelected() Then Exit Sub
        If activeSelection.NodeType <> "asset" Then
            InformUser.NoAssetSelected(MultiLang.Translate("Edit Nameplate"), "You must first select an asset!")
            Exit Sub
        End If
        Try
            Dim as_count As Integer = _pdo.getAssetCount(activeAsset.asset_org_site, activeAsset.asset_UUID)
            ' A count of 0 means the asset is gone, so the editor is not opened. A failed count
            ' query also stops here, after a server-connection warning.
            If as_count = 0 Then
                MessageBox.Show(MultiLang.Translate("This asset has been deleted"), MultiLang.Translate("Edit Nameplate"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
        Catch ex As Exception
            Debug.DisplayError(ex)
            InformUser.Warning(MultiLang.Translate("Could not gather information on the Asset."), MultiLang.Translate("Server connection"))
            Return
        End Try
        editNamePlate(activeAsset.asset_org_site, activeAsset.as_db_site, activeAsset.as_db_id, activeAsset.as_type_code, activeAsset.asset_UUID)
    End Sub


    Friend Sub editNamePlate(asset_org_site As String, as_db_site As String, as_db_id As String, as_type_code As String, asset_uuid As String)
        _assets.NamePlate(asset_org_site, as_db_site, as_db_id, as_type_code, asset_uuid)

    End Sub

    ''' <summary>
    ''' Unpacks the first row of a summary dataset into the five-argument editNamePlate overload.
    ''' That overload skips the selection and existence checks done by the parameterless one. Any
    ''' failure, including an empty table, is logged and shown as a setup error.
    ''' </summary>
    Friend Sub editNamePlateByAssetSummary(ByVal asset_summary_dataset As DataSet)


        Try
            ' Accepts either the q_belmemex_as_sum or the AssetInfo layout. Only the first row is
            ' used.
            If asset_summary_dataset.Tables.Contains("q_belmemex_as_sum") Then
                Dim row As DataRow
                row = asset_summary_dataset.Tables("q_belmemex_as_sum").Rows(0)
                editNamePlate(row.Item("asset_org_site"), row.Item("as_db_site"), row.Item("as_db_id"), row.Item("as_type_code"), row.Item("asset_UUID").ToString)
            Else
                Dim row As DataRow
                row = asset_summary_dataset.Tables("AssetInfo").Rows(0)
                editNamePlate(row.Item("AssetOrgSite"), row.Item("AssetTypeID"), row.Item("as_db_id"), row.Item("as_type_code"), row.Item("AssetUUID").ToString)
            End If

        Catch ex As Exception
            Debug.DisplayError(ex)
            MessageBox.Show(MultiLang.Translate("Error getting data to set up Edit Nameplate"), MultiLang.Translate("Edit Nameplate Command"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Friend Sub showModelManager()
        _models.Manager()
    End Sub

    Friend Sub addModel()
        _models.Add()
    End Sub

    Friend Sub showModelNamePlate(ByRef model_info_dataset As Object)
        _models.NamePlate(model_info_dataset)
    End Sub

    Friend Sub showManualMtapOverride()
        _formDisplayer.ManualMtapOverride()
    End Sub

    Friend Sub addAsset(Optional ByVal asset_name As String = Nothing)
        _assets.Add(asset_name)
    End Sub

    Friend Sub addAssetFromModel()
        _assets.AddFromModel()
    End Sub

    Friend Sub copyAsset()
        _assets.Copy()
    End Sub

    Friend Sub removeAsset()
        _assets.Delete()
    End Sub

    Friend Sub moveAsset()
        _assets.Move()
    End Sub

    Friend Sub mergeAsset()
        _assets.Merge()
    End Sub

    Friend Sub ShowHealthLevel()
        _assets.HealthLevel()
    End Sub

    Friend Sub addSegment()
        _segments.Add(ReferenceObjects.SegmentTypeConstants.standard_segment)
    End Sub

    Friend Sub addFolder()
        _segments.Add(ReferenceObjects.SegmentTypeConstants.folder)
    End Sub

    Friend Sub editSegment()
        _segments.Edit()
    End Sub

    Friend Sub moveSegment()
        _segments.Move()
    End Sub

    Friend Sub removeSegment()
        _segments.Remove()
    End Sub


    Friend Sub showTestHistory()
        _testHistory.Display()
    End Sub

    Friend Sub showEACTestHistory()
        _eacTestHistory.DisplayEACTestHistory()
    End Sub
    ''' <summary>
    ''' Holds the most recent form built by either GetSimpleTestHistory function, and each call
    ''' replaces it. RefreshTestHistory refreshes only this form.
    ''' </summary>
    Private _simpleHistoryForm As TestHistoryForm
    ''' <summary>
    ''' Retrieve a simple test history data set for display on the spread.
    ''' INTERFACE: belmemexAssetsCom.GetSimpleTestHistory
    ''' </summary>
    ''' <param name="selection_identifier">Optional. Identifies if the incoming object is a control or a menu item. If <c>selection_identifier</c> is omitted then
    ''' the object is assumed to be a control.</param>
    ''' <param name="container_form">set to me if done from UI. Set to null if done from PDP. Required.</param>
    ''' <returns>a Basic Spread Control,otherwise nothing</returns>
    ''' <remarks>Will only run if called with a asset in the active selection.  Pops a warning if not.
    ''' </remarks>
    Friend Function GetSimpleTestHistory(ByVal selection_identifier As ZenroLin.SelectionIdentifier, container_form As Object) As IFormStackable
        ' The multi-select and node-type checks return Nothing after a warning, so no form is
        ' built in those cases.
        If activeSelection.isMultiSelectMode Then
            InformUser.Warning(MultiLang.Translate("Please Select only ONE Asset."), MultiLang.Translate("Test History"))
            Return Nothing
        End If
        If activeSelection.NodeType <> "asset" Then
            InformUser.NoAssetSelected(MultiLang.Translate("Test History"), "You must first select an asset!")
            Return Nothing
        End If

        ' A new history of the selected asset, on its first technology.
        _simpleHistoryForm = New TestHistoryForm(_refs, container_form, selection_identifier, activeAsset.as_db_site, activeAsset.as_db_id, activeAsset.as_type_code, activeAsset.name)
        ' FormInitialize runs before start, the same order the test-type variant uses.
        _simpleHistoryForm.FormInitialize()
        _simpleHistoryForm.start()
        Return _simpleHistoryForm
    End Function

    Friend Function GetSimpleTestHistoryByTestTypeAndSection(ByVal selection_identifier As ZenroLin.SelectionIdentifier, container_form As Object, incoming_object As Object) As Object
        If activeSelection.isMultiSelectMode Then
            InformUser.Warning(MultiLang.Translate("Please Select only ONE Asset."), MultiLang.Translate("Test History"))
            Return Nothing
        End If
        If activeSelection.NodeType <> "asset" Then
            InformUser.NoAssetSelected(MultiLang.Translate("Test History"), "You must first select an asset!")
            Return Nothing
        End If

        ' incoming_object is converted to the interface type implicitly. An object of another type
        ' throws, and since there is no handler here the exception reaches the caller.
        Dim po As methodInterfaceObjects.showTestHistoryByTestTypeAndSectionInterface = incoming_object
        _simpleHistoryForm = New TestHistoryForm(_refs, container_form, selection_identifier, po.as_db_site, po.as_db_id, po.as_Type_Code, po.AssetName)
        ' The form stays hidden while it is set up. setAssetInterface receives the singleton, and
        ' isLoadedByAssetSummary is set before start. start then opens on the given technology
        ' type, test type and section.
        _simpleHistoryForm.Hide()
        _simpleHistoryForm.setAssetInterface = GetInstance()
        _simpleHistoryForm.FormInitialize()
        _simpleHistoryForm.isLoadedByAssetSummary = True
        _simpleHistoryForm.start(po.techTypeId, po.test_type_id, po.belmemex_as_sect_id)
        Return _simpleHistoryForm
    End Function

    ''' <summary>
    ''' Refreshes the shared test history first. It then refreshes the asset/global check menu of
    ''' the last simple history form, but only if that form's AssetUUID matches current_object's
    ''' string form. Errors in that second step are ignored.
    ''' </summary>
    Friend Sub RefreshTestHistory(ByVal current_object As Object)
        _testHistory.RefreshTestHistory(current_object)
        Try
            If _simpleHistoryForm IsNot Nothing Then
                If _simpleHistoryForm.AssetUUID = current_object.ToString Then
                    _simpleHistoryForm.refreshAssetAndGlobalCheckMenu()
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub
    Friend Sub RefreshWatchlist(ByVal current_object As Object)
        Dim openform As Form
        ' Stops after the first FormWatchList it finds, so only one open watch list is refreshed.
        ' current_object is not used.
        For Each openform In _ui.mdichildren
            If TypeOf openform Is FormWatchList Then
                Dim form_watch_list As FormWatchList = openform
                form_watch_list.refreshCurrentWatchList()
                Return
            End If
        Next
    End Sub
    Friend Sub RefreshSiteNavigatorLastTestsTaken(ByVal current_object As Object)
        Dim asset_uuid As String
        Try
            ' current_object must convert to a String holding an asset UUID; if the conversion
            ' fails, the method returns without doing anything.
            asset_uuid = current_object
        Catch ex As Exception
            Exit Sub
        End Try
        Dim openform As Form
        Dim site_nav_form As FormSiteNavigator
        Dim asset_summary_ds As DataSet
        For Each openform In _ui.mdichildren
            If TypeOf openform Is FormSiteNavigator Then
                site_nav_form = openform
                ' The summary is fetched on the calling thread, using the active asset's site.
                ' Only the two panel updates are marshalled with BeginInvoke when the navigator
                ' needs it. They then run asynchronously, in the order written.
                asset_summary_ds = _pdo.getBelmeMexAssetSummaryList(activeAsset.asset_org_site, asset_uuid)
                If site_nav_form.InvokeRequired Then
                    site_nav_form.BeginInvoke(New MethodInvoker(Sub()
                                                                    site_nav_form.RefreshLastTestTaken(asset_uuid, asset_summary_ds)
                                                                    site_nav_form.LoadSelectionInfoPanelForAsset(asset_summary_ds, asset_uuid)
                                                                End Sub))
                Else
                    site_nav_form.RefreshLastTestTaken(asset_uuid, asset_summary_ds)
                    site_nav_form.LoadSelectionInfoPanelForAsset(asset_summary_ds, asset_uuid)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Performs the same lookup as RefreshSiteNavigatorLastTestsTaken. The test-setup panel of each
    ''' open navigator is updated directly on the calling thread.
    ''' </summary>
    Friend Sub RefreshTestSetup(ByVal current_object As Object)
        Dim asset_uuid As String
        Try
            asset_uuid = current_object
        Catch ex As Exception
            Exit Sub
        End Try
        Dim openform As Form
        Dim site_nav_form As FormSiteNavigator
        Dim asset_summary_ds As DataSet
        For Each openform In _ui.mdichildren
            If TypeOf openform Is FormSiteNavigator Then
                site_nav_form = openform
                asset_summary_ds = _pdo.getBelmeMexAssetSummaryList(activeAsset.asset_org_site, asset_uuid)
                site_nav_form.SetupTestSetupPanel(asset_summary_ds)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Route to the Models_Warningsettings class to perform of task setup for the alarm settings form
    ''' </summary>
    ''' <param name="is_active_selection"></param>
    ''' <param name="model_db_site"></param>
    ''' <param name="model_db_id"></param>
    ''' <param name="model_id">* first column in the tree</param>
    ''' <param name="model_name">* second column in the tree (in selection panel)</param>
    ''' <param name="as_db_site"></param>
    ''' <param name="as_db_id"></param>
    ''' <param name="as_type_code"></param>
    ''' <remarks>this subroutine can initiate
    ''' from either a model gui or a asset gui.
    '''</remarks>
    Friend Sub showModelWarningSettings(ByVal Optional is_active_selection As Boolean = True, ByVal Optional model_db_site As String = "", ByVal Optional model_db_id As String = "", ByVal Optional model_id As String = "", ByVal Optional model_name As String = "", ByVal Optional as_db_site As String = "", ByVal Optional as_db_id As String = "", ByVal Optional as_type_code As String = "")
        _models.WarningSettings(is_active_selection, model_db_site, model_db_id, model_id, model_name, as_db_site, as_db_id, as_type_code)
    End Sub


    ''' <summary>
    ''' Route to the warning setting class to setup the task for a global template
    ''' </summary>
    ''' <param name="is_active_selection"></param>
    ''' <param name="asset_org_site"></param>
    ''' <param name="asset_UUID"></param>
    ''' <param name="template_name"></param>
    ''' <param name="as_db_site"></param>
    ''' <param name="as_db_id"></param>
    ''' <param name="as_type_code"></param>
    ''' <remarks></remarks>
    Friend Sub showGlobalWarningSettings(ByVal Optional is_active_selection As Boolean = True, ByVal Optional asset_org_site As String = "", ByVal Optional asset_UUID As String = "", ByVal Optional template_name As String = "", ByVal Optional as_db_site As String = "", ByVal Optional as_db_id As String = "", ByVal Optional as_type_code As String = "")
        _warningSettings.GlobalSettings(is_active_selection, asset_org_site, asset_UUID, template_name, as_db_site, as_db_id, as_type_code)
    End Sub
    Friend Sub showWarningSettings(ByVal Optional is_active_selection As Boolean = True, ByVal Optional asset_org_site As String = "", ByVal Optional asset_UUID As String = "", ByVal Optional asset_name As String = "", ByVal Optional as_db_id As String = "", ByVal Optional as_db_site As String = "", ByVal Optional as_type_code As String = "")
        _warningSettings.AssetSettings(is_active_selection, asset_org_site, asset_UUID, asset_name, as_db_id, as_db_site, as_type_code)
    End Sub

    Friend Sub showWarningSettingsButton()
        _warningSettings.AssetSettingsButton()
    End Sub

    Friend Sub showCount()
        ' Shows the number of entries in the host's open-form list.
        MessageBox.Show(_ui.openFormData.count)
    End Sub

    Friend Sub SimpleTestSelection()
        _testSelection.DisplaySimple()
    End Sub

    Friend Sub testSelectionSkipMtap(Optional tech_type_to_load As Integer = 1)
        ' tech_type_to_load defaults to 1 in both test-selection entry points.
        _testSelection.SkipMTapAndDisplay(tech_type_to_load)
    End Sub

    Friend Sub testSelection(Optional tech_type_to_load As Integer = 1)
        _testSelection.Display(tech_type_to_load)
    End Sub

    Sub editTempWarningSettingsAsset()
        _warningSettings.EditAssetTemplate()
    End Sub

    Friend Sub showTestHistoryByTestTypeAndSectionInterface(ByVal show_test_history_interface_object As Object)
        _testHistory.DisplayByTestTypeAndSection(show_test_history_interface_object)
    End Sub

    Friend Sub showTestHistoryByTestTypeInterface(asset_org_site As String, asset_UUID As String, as_db_site As String, as_db_id As String, as_type_code As String, asset_name As String, belmemex_tech_class_id As Integer, test_type_id As Integer, belmemex_as_sect_id As Integer)
        _testHistory.DisplayByTestType(asset_org_site, asset_UUID, as_db_site, as_db_id, as_type_code, asset_name, belmemex_tech_class_id, test_type_id, belmemex_as_sect_id)
    End Sub

    Friend Sub updateWatchList()
        Try
            ' With no watch list registered, clsFormRef.FormWatchList is Nothing; the resulting
            ' exception is only logged.
            clsFormRef.FormWatchList.refresh_WatchList()
            clsFormRef.FormWatchList.UpdateSelection()
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
    End Sub

    Friend Sub showWatchListLocal(ByVal Optional is_initial_start As Boolean = False)
        _formDisplayer.WatchListLocal(is_initial_start)
    End Sub
    Friend Sub showWatchList(ByVal Optional is_initial_start As Boolean = False)
        _formDisplayer.WatchList(is_initial_start)
    End Sub
    ''' <summary>
    ''' Loads the site by code and works out its UUID, name, EAC flag and virtual segment. These are
    ''' stored on the active selection. When update_forms is set, SiteChange then runs so the UI and
    ''' dependent forms follow.
    ''' </summary>
    Sub updateSiteActiveSelections(site_code As String, Optional site_name As String = Nothing, Optional update_forms As Boolean = False, Optional update_from_form As belmemex.assetmanager.tree_form_type = belmemex.assetmanager.tree_form_type.none)

        Dim site_list_ds As DataSet
        Dim virtual_segment_list_ds As DataSet
        Dim site_uuid As String = ""

        Try

            site_list_ds = _pdo.getSitesList(site_code)
            ' The UUID stays "" when the column holds DBNull.
            If Not site_list_ds.Tables("site").Rows(0).Item("UUID") Is DBNull.Value Then
                site_uuid = site_list_ds.Tables("site").Rows(0).Item("UUID").ToString()
            End If
            ' A caller-supplied site_name is used as given; only Nothing triggers the lookup. An
            ' empty site list then throws "No site found", which the handler below catches.
            If site_name Is Nothing Then
                If site_list_ds.Tables("site").Rows.Count > 0 Then
                    site_name = site_list_ds.Tables("site").Rows(0).Item("user_tag_ident")
                Else
                    Throw New Exception(MultiLang.Translate("No site found"))
                End If
            End If
            Dim can_eac_be_activated As String = "0"
            ' can_eac_be_activated is read again after the call. Any value other than "0" marks
            ' the site as having EAC.
            _pdo.getEACList(site_code,,, True, can_eac_be_activated)

            If can_eac_be_activated <> "0" Then
                activeSelection.site.has_eac = True
            Else
                activeSelection.site.has_eac = False
            End If

            ' Cleared first, so a site without a virtual segment does not keep the previous site's
            ' UUID.
            activeSelection.site.virtual_segment_uuid = ""

            virtual_segment_list_ds = _pdo.getSiteVirtualSegment(site_code)

            If virtual_segment_list_ds.Tables(0).Rows.Count > 0 Then
                activeSelection.site.virtual_segment_uuid = virtual_segment_list_ds.Tables(0).Rows(0).Item("segment_uuid").ToString()
            End If


            ' has_eac and virtual_segment_uuid are already written above. An exception before this
            ' point leaves those two updated, while name, code, UUID and NodeType keep their old
            ' values.
            activeSelection.site.site_name = site_name
            activeSelection.site.site_code = site_code
            activeSelection.site.site_uuid = site_uuid
            activeSelection.NodeType = "site"

            ' update_forms defaults to False, so by default only the selection changes and no form
            ' is notified.
            If update_forms Then
                SiteChange(update_from_form)
            End If


        Catch ex As Exception
            Debug.DisplayError(ex)
            MessageBox.Show(MultiLang.Translate("Error with selecting site."), MultiLang.Translate("Select Site"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Sub updateSegmentActiveSelections(segment_site As String, segment_uuid As String)
        _segments.UpdateActiveSelections(segment_site, segment_uuid)
    End Sub

    Sub updateAssetActiveSelections(asset_org_site As String, asset_uuid As String, Optional issue_selection_notification As Boolean = True, Optional update_from_form As belmemex.assetmanager.tree_form_type = belmemex.assetmanager.tree_form_type.none, Optional segment_path As String = "", Optional site_path As String = "")
        ' The site and segment paths are joined with a backslash before forwarding. Example:
        ' "Plant1" and "LineA" give "Plant1\LineA"; with both defaults the path is just "\".
        _assets.UpdateActiveSelections(asset_org_site, asset_uuid, issue_selection_notification, update_from_form, site_path & "\" & segment_path)
    End Sub
    ''' <summary>
    ''' Copies the test-history selection into _testHistory first. It then asks the host for the
    ''' component registered under techTypeId and calls its methodInterface late-bound with
    ''' dataMethodCall. Any failure in that call is reported as the component not being available.
    ''' </summary>
    Friend Sub ShowTestRawData(ByVal incoming_test_history_active_selection As Object)
        Dim selection As methodInterfaceObjects.TestHistoryActiveSelection = incoming_test_history_active_selection
        SetTestHistoryActiveSelection(selection.AssetOrgSite,
                                      selection.AssetUUID,
                                      selection.as_db_site,
                                      selection.as_db_id,
                                      selection.as_Type_Code,
                                      selection.date_time,
                                      selection.belmemex_as_sect_id,
                                      selection.belmemex_as_sect_name,
                                      selection.belmemex_class_name,
                                      selection.test_name,
                                      selection.test_type_id)

        Dim test_hist_temporary_type_form As Object
        test_hist_temporary_type_form = _ui.getComponentRef(selection.techTypeId)
        Try
            test_hist_temporary_type_form.methodInterface(selection.dataMethodCall, New Object)
        Catch ex As Exception
            Debug.DisplayError(ex)
            MessageBox.Show(MultiLang.Translate("The Selected Component is Not Available"), MultiLang.Translate("Component Selected"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    Friend Sub SetTestHistoryActiveSelection(ByVal asset_org_site As String, ByVal asset_UUID As String, ByVal as_db_site As String, ByVal as_db_id As String, ByVal as_type_code As String, ByVal date_time As String, ByVal belmemex_as_sect_id As String, ByVal belmemex_as_sect_name As String, ByVal belmemex_class_name As String, ByVal test_name As String, ByVal test_type_id As String)

        _testHistory.SetActiveSelection(asset_org_site, asset_UUID, as_db_site, as_db_id, as_type_code, date_time, belmemex_as_sect_id, belmemex_as_sect_name, belmemex_class_name, test_name, test_type_id)

    End Sub
    Friend Sub SiteChange(Optional update_from_form As belmemex.assetmanager.tree_form_type = belmemex.assetmanager.tree_form_type.none)
        ' _inUpdate is set while the UI broadcasts the change, so any SiteSelectionNotification
        ' call made during the broadcast exits at once. The forms are then updated once, by the
        ' call below. It is cleared also when the broadcast throws, so later notifications still run.
        _inUpdate = True
        Try
            _ui.SiteSelectionNotification()
        Finally
            _inUpdate = False
        End Try
        ' Runs after the flag is cleared, so the forms are updated once per SiteChange. If the
        ' broadcast throws, the Finally still clears the flag, but the exception leaves the method
        ' before reaching this call.
        SiteSelectionNotification(update_from_form)
    End Sub

    Friend Sub SiteSelectionNotification(Optional update_from_form As belmemex.assetmanager.tree_form_type = belmemex.assetmanager.tree_form_type.none)
        If _inUpdate Then Exit Sub
        ' Each dependent form is updated in its own Try, so one failure does not stop the rest.
        ' Forms that are not open (Nothing) are skipped.
        Try
            DisplayNode(activeSelection.site.site_code, node_type.site, activeSelection.site.site_code, activeSelection.site.site_code,,,,, update_from_form)
            ' DoEvents lets pending window messages run after the navigator moves and before the
            ' other forms are updated.
            Application.DoEvents()

        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
        Try
            If clsFormRef.FormMoveSegment Is Nothing = False Then clsFormRef.FormMoveSegment.UpdateLocation()
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
        Try
            If clsFormRef.FormAddSegment Is Nothing = False Then clsFormRef.FormAddSegment.UpdateLocation()
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
        Try

            ' siteCondition is rerun without tree loading, and only when a site-condition form is
            ' registered.
            If clsFormRef.SiteCondition Is Nothing = False Then siteCondition()

        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
    End Sub

    Friend Sub ReloadFolderAndDisplayAsset(ByVal asset_org_site As String, ByVal asset_UUID As String, ByVal segment_site As String, ByVal segment_uuid As String)
        If clsFormRef.FormSiteNavigator Is Nothing = False Then
            ' Does nothing when no site navigator is open.
            clsFormRef.FormSiteNavigator.ReloadFolderAndDisplayAsset(asset_org_site, asset_UUID, segment_site, segment_uuid)
        End If
    End Sub
    ''' <summary>
    ''' Unlike SiteChange, there is no Finally here. If the UI broadcast throws, the handler clears
    ''' _inUpdate, and AssetSelectionNotification is not run.
    ''' </summary>
    Friend Sub AssetChange(Optional update_from_form As belmemex.assetmanager.tree_form_type = belmemex.assetmanager.tree_form_type.none)
        Try
            _inUpdate = True
            _ui.AssetSelectionNotification()
            ' Cleared before the notification call, because AssetSelectionNotification returns
            ' early while the flag is set.
            _inUpdate = False
            AssetSelectionNotification(update_from_form)
        Catch ex As Exception
            Debug.DisplayError(ex)
            _inUpdate = False
        End Try
    End Sub
    ''' <summary>
    ''' The last asset selection that was acted on. ActiveSelectionIsLastSelection compares against
    ''' it so that repeat notifications are skipped.
    ''' </summary>
    Private _lastSelection As LastSelection
    ''' <summary>
    ''' Returns True only when the UUID, site and segment UUID all match the active asset and
    ''' selectionType is 2. Before any asset notification selectionType is 0, so the first call
    ''' always returns False. Example: selecting asset A twice returns True the second time. A
    ''' segment notification during an update sets selectionType to 1, so reselecting A afterwards
    ''' returns False.
    ''' </summary>
    Private Function ActiveSelectionIsLastSelection() As Boolean
        ' ensure that real change in selection has actually occured.
        Dim as_local As Global.belmemex.util.selection.Asset
        as_local = activeSelection.asset
        If (
        _lastSelection.asset_UUID <> as_local.asset_UUID Or
        _lastSelection.asset_org_site <> as_local.asset_org_site Or
        _lastSelection.asset_segment_uuid <> as_local.asset_segment_uuid Or
           _lastSelection.selectionType <> 2) Then
            Return False
        Else
            Return True
        End If
    End Function
    Friend Sub AssetSelectionNotification(Optional update_from_form As belmemex.assetmanager.tree_form_type = belmemex.assetmanager.tree_form_type.none)
        ' ensure that real change in selection has actually occured.
        Dim asl As Global.belmemex.util.selection.Asset = activeSelection.asset
        ' Repeats are dropped before the _inUpdate check, so a repeat arriving during a broadcast
        ' also exits here.
        If ActiveSelectionIsLastSelection() Then Exit Sub
        ' A call made while _inUpdate is set (AssetChange's broadcast) records nothing, so the
        ' call that follows the broadcast still counts as new and updates the forms.
        If _inUpdate Then Exit Sub

        ' The selection is recorded before the single-asset check. A repeated notification for the
        ' same asset in multi-select mode is therefore dropped before it reaches the warning.
        _lastSelection.asset_UUID = asl.asset_UUID
        _lastSelection.asset_org_site = asl.asset_org_site
        _lastSelection.asset_segment_uuid = asl.asset_segment_uuid
        _lastSelection.selectionType = 2
        asl = Nothing

        If Not AssertSingleAssetIsSelected() Then Exit Sub
        ' ensure that other selection type info is cleared.
        activeSelection.asset.assetSummaryPanel = Nothing
        Try
            ' The navigator is moved to the active asset within its segment's site; the other
            ' forms follow only afterwards.
            DisplayNode(activeAsset.asset_segmentsite, node_type.asset, activeAsset.asset_UUID, activeAsset.asset_org_site, activeAsset.as_db_site, activeAsset.as_db_id, activeAsset.as_type_code, activeAsset.asset_segment_uuid, update_from_form)
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
        Try
            If clsFormRef.FormAddAsset Is Nothing = False Then clsFormRef.FormAddAsset.UpdateLocation()
            If clsFormRef.FormAddAssetFromModel Is Nothing = False Then clsFormRef.FormAddAssetFromModel.UpdateLocation()
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
        Try
            If clsFormRef.FormMoveAsset Is Nothing = False Then clsFormRef.FormMoveAsset.UpdateLocationFromAsset()
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
        Try
            If clsFormRef.FormMoveSegment Is Nothing = False Then clsFormRef.FormMoveSegment.UpdateLocation()
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
        Try
            If clsFormRef.FormAddSegment Is Nothing = False Then clsFormRef.FormAddSegment.UpdateLocation()
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
        Try
            If clsFormRef.FormMergeAssets Is Nothing = False Then clsFormRef.FormMergeAssets.AssetClick()
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try

        Try

            If clsFormRef.AssetSummary Is Nothing = False Then
                assetSummary(False)
            End If

        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
        Try
            If clsFormRef.SimpleSearchController Is Nothing = False Then clsFormRef.SimpleSearchController.NewAssetSelected()
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try

    End Sub


    Friend Sub SegmentChange(Optional update_from_form As belmemex.assetmanager.tree_form_type = belmemex.assetmanager.tree_form_type.none, Optional full_path As String = "")
        Try
            ' Same guard as SiteChange. While it is set, SegmentSelectionNotification only marks
            ' the selection type and returns. The handler also clears _inUpdate, so an exception
            ' from the UI broadcast does not leave every later notification blocked.
            _inUpdate = True
            _ui.SegmentSelectionNotification()
            _inUpdate = False
            ' Runs only after the broadcast returns normally, with _inUpdate already cleared, so
            ' the segment forms are updated once.
            SegmentSelectionNotification(update_from_form, full_path)
        Catch ex As Exception
            Debug.DisplayError(ex)
            _inUpdate = False
        End Try
    End Sub

    Friend Sub SegmentSelectionNotification(Optional update_from_form As belmemex.assetmanager.tree_form_type = belmemex.assetmanager.tree_form_type.none, Optional full_path As String = "")
        ' Setting selectionType to 1 makes the next asset notification count as new, even for the
        ' same asset, because ActiveSelectionIsLastSelection requires 2.
        If _inUpdate Then
            _lastSelection.selectionType = 1
            Exit Sub
        End If
        Try
            DisplayNode(activeSelection.segment.segment_site, node_type.segment, activeSelection.segment.segment_uuid, activeSelection.segment.segment_site,,,,, update_from_form)
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
        Try
            If clsFormRef.FormAddAsset Is Nothing = False Then clsFormRef.FormAddAsset.UpdateLocation()
            If clsFormRef.FormAddAssetFromModel Is Nothing = False Then clsFormRef.FormAddAssetFromModel.UpdateLocation()
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
        Try
            If clsFormRef.FormMoveAsset Is Nothing = False Then clsFormRef.FormMoveAsset.UpdateLocationFromSegment()
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
        Try
            If clsFormRef.FormMoveSegment Is Nothing = False Then clsFormRef.FormMoveSegment.UpdateLocation()
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try

        Try
            If clsFormRef.FormAddSegment Is Nothing = False Then clsFormRef.FormAddSegment.UpdateLocation()
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
        Try
            If clsFormRef.FormAddAssetFromModel Is Nothing = False Then clsFormRef.FormAddAssetFromModel.UpdateLocation()
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try

        Try
            Dim site_path As String = ""
            ' A caller-provided full_path skips the server lookup. An empty result means the
            ' segment could not be resolved. The user is then warned, and the navigator reloads
            ' that site at the segment.
            If full_path = "" Then

                site_path = Global.belmemex.util.General.GetDisplayPathIncludingSegment(_pdo, activeSelection.segment.segment_site, activeSelection.segment.segment_uuid, activeSelection.segment.name)
            Else
                site_path = full_path
            End If
            If site_path = "" Then
                MessageBox.Show(MultiLang.TranslateFormat("Could not Select Folder. Folder may have been updated.{0}Refreshing Site Navigator", Environment.NewLine), MultiLang.Translate("Site Navigator"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                clsFormRef.FormSiteNavigator.refreshSite(activeSelection.segment.segment_site, activeSelection.segment.segment_uuid)
            End If
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try

    End Sub
    Friend Sub ShowConsolidatedView(ByVal Optional summary_list_dataset As DataSet = Nothing, ByVal Optional error_code As Integer = -1)
        _formDisplayer.ConsolidatedView(summary_list_dataset:=summary_list_dataset, error_code:=error_code)
    End Sub
    Friend Sub showEACManager()
        _formDisplayer.showEACManager()
    End Sub

    Friend Sub showHistorian()
        _formDisplayer.showHistorian()
    End Sub

    Friend Sub showEAMLiveStatus()
        _formDisplayer.showEAMLiveStatus()
    End Sub


    Friend Sub modelWarningSettingsAsset(ByVal Optional use_active_selection As Boolean = True, ByVal Optional asset_org_site As String = "", ByVal Optional asset_UUID As String = "", ByVal Optional as_db_site As String = "", ByVal Optional as_db_id As String = "", ByVal Optional as_type_code As String = "", ByVal Optional asset_name As String = "")

        _models.WarningSettingsAsset(use_active_selection, asset_org_site, asset_UUID, as_db_site, as_db_id, as_type_code, asset_name)

    End Sub
    ''' <summary>
    ''' Moves the site navigator, if it is open, to the given node. In Field Tester Local the watch
    ''' list also follows the selection. Errors are logged only.
    ''' </summary>
    Private Sub DisplayNode(ByVal site_code As String,
                            ByVal display_node_type As node_type,
                            Optional ByVal node_id As String = "",
                            Optional ByVal original_site_code As String = "",
                            Optional ByVal as_db_site As String = "",
                            Optional ByVal as_db_id As String = "",
                            Optional ByVal as_type_code As String = "",
                            Optional as_segment_uuid As String = "",
                            Optional update_from_form As belmemex.assetmanager.tree_form_type = belmemex.assetmanager.tree_form_type.none)
        Dim selected_node_type As String = ""
        Try
            Dim show_loading_dialog_box As Boolean
            Select Case display_node_type
                Case node_type.asset
                    selected_node_type = "asset"
                    show_loading_dialog_box = False
                Case node_type.segment
                    selected_node_type = "segment"
                    show_loading_dialog_box = False
                Case node_type.site
                    selected_node_type = "site"
                    show_loading_dialog_box = True
            End Select

            Dim change_selection As Boolean = True
            ' The navigator changes its own selection only when the update came from the navigator
            ' itself (update_from_form = frmSiteNavigator). For any other source it only displays
            ' the node.
            If Not update_from_form = tree_form_type.frmSiteNavigator Then change_selection = False
            If clsFormRef.FormSiteNavigator Is Nothing = False Then clsFormRef.FormSiteNavigator.DisplayNode(site_code, display_node_type, node_id, original_site_code, as_db_site, as_db_id, as_type_code, as_segment_uuid, True, change_selection)

            If isFieldTesterLocal() Then
                If clsFormRef.FormWatchList Is Nothing = False Then clsFormRef.FormWatchList.updateSelection(site_code, node_id, original_site_code)
            End If
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
    End Sub

    'Get Spread for Detailed Report which is same as FPSpread Of TestHistroy
    Friend Function getSpreadForDetailReport(ByVal chart_info_args As Object) As FpSpread

        ' Builds a new FpSpread through SpreadCreator, using this instance's data object and UI.
        ' If anything throws, the error is logged and Nothing is returned.
        Dim SpreadCreatorObject As New SpreadCreator
        Dim _spread As New FpSpread

        Try

            SpreadCreatorObject.pdo = _pdo
            SpreadCreatorObject.ui = _ui
            'in case of drag and drop, and open a new window
            If _detailedReportDS Is Nothing And chart_info_args.panelHeight <> "" Then
                Dim drag_drop_dataset As DataSet
                drag_drop_dataset = New DataSet("dsDragDrop")
                drag_drop_dataset.Tables.Add("DragDrop")
                drag_drop_dataset.Tables("DragDrop").Columns.Add("id")
                drag_drop_dataset.Tables("DragDrop").Columns.Add("id_type")
                drag_drop_dataset.Tables("DragDrop").Columns.Add("row_type")
                ' The "-11" and "-24" values go straight to the spread builder. Other non-empty
                ' values are first split on "|".
                If chart_info_args.panelHeight = "-11" Or chart_info_args.panelHeight = "-24" Then
                    SpreadCreatorObject.CreatTestHistorySpreadForDetailedReport(_spread, chart_info_args)
                Else 'dragdrop

                    Dim id_array As String() = chart_info_args.panelHeight.Split("|")
                    Dim i As Int16
                    For i = 0 To id_array.Length - 1

                        'Creating ds for drag drop data which is retrieved from Test History Spread
                        Dim drag_drop_dataset_row As DataRow = drag_drop_dataset.Tables("DragDrop").NewRow
                        drag_drop_dataset_row("id") = id_array(i)
                        If id_array(i).EndsWith("s") Then
                            drag_drop_dataset_row("row_type") = "belmemex_test_scalar_data"
                            drag_drop_dataset_row("id") = id_array(i).Remove(id_array(i).Length - 1)
                        Else
                            Select Case id_array(i)
                                Case "baseline",
                                    "blank",
                                    "testheader",
                                    "demodblank",
                                    "belmemex_spa_alarm_reg"

                                    drag_drop_dataset_row("row_type") = id_array(i)
                                Case Else
                                    drag_drop_dataset_row("row_type") = "belmemex_test_event_num_data"
                            End Select
                        End If
                        drag_drop_dataset.Tables("DragDrop").Rows.Add(drag_drop_dataset_row)

                    Next

                    _spread.Name = MultiLang.Translate("Test History Spread")
                    SpreadCreatorObject.CreatTestHistorySpreadForDetailedReport(_spread, chart_info_args)

                End If

            Else
                SpreadCreatorObject.CreatTestHistorySpreadForDetailedReport(_spread, chart_info_args)

            End If

            Return _spread

        Catch ex As Exception
            Debug.DisplayError(ex)
            Return Nothing
        End Try

    End Function

    'Get Spread Which is same as FPSpread of TestSetUp
    Friend Function getSpreadForReport(ByVal chart_info_args As Object, ByVal drag_drop_dataset As DataSet) As FpSpread
        ' Built the same way as getSpreadForDetailReport, except the drag-drop dataset comes from
        ' the caller. Failures return Nothing without logging.
        Try
            Dim SpreadCreatorObject As New SpreadCreator
            Dim _spread As New FpSpread

            SpreadCreatorObject.pdo = _pdo
            SpreadCreatorObject.ui = _ui
            SpreadCreatorObject.CreatTestHistorySpreadForReport(_spread, chart_info_args, drag_drop_dataset)
            Return _spread
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    'Method for Initializing and ReturnNing VeriferTestSetupSetting form
    Friend Function ShowTestLocSelectionForm(ByRef test_setup_dataset As DataSet, ByVal test_type_id As Integer, Optional is_mce_test As Boolean = False) As Boolean
        ' The result is the dialog's _isMceTest value, read right after construction.
        Dim frmVerifyTestSetupSetting As New VerifyTestSetupSettings(_ui, test_setup_dataset, test_type_id, is_mce_test)
        If Not frmVerifyTestSetupSetting._isMceTest Then
            Return False

        Else

            Return True
        End If
    End Function
    ''' <summary>
    ''' Assert if the current Field Tester mode is Local
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>The checks the current mode and returns 
    ''' true if current mode is Local,othewise false.</remarks>
    Private Function isFieldTesterLocal() As Boolean
        ' Compares the host's GetAppMode with AppMode.Local. Callers here use it to change menu
        ' visibility, block multi-select and also move the watch list.
        If _ui.GetAppMode() = Global.belmemex.util.AppMode.Local Then Return True
        Return False

    End Function

    Private ReadOnly Property activeAsset() As Global.belmemex.util.selection.Asset
        Get
            ' Read through _refs on every access, so it reflects the current active asset rather
            ' than one captured at setup.
            Return _refs.ActiveAsset
        End Get
    End Property


    ''' <summary>
    ''' Generate Event Info Asset Data Value Data Set
    ''' </summary>
    ''' <param name="asset_uuid"></param>
    ''' <param name="asset_user_tag_ident"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function GenerateEventInfoAssetDataValue(asset_uuid As String, asset_user_tag_ident As String) As DataSet
        ' Builds a one-table, one-row "event_info" dataset. On error the exception is logged and
        ' the dataset is returned as far as it was built.
        Dim ds_asset_data As DataSet
        ds_asset_data = New DataSet("event_info")
        Try
            ds_asset_data.Tables.Add("info")

            ds_asset_data.Tables.Item(0).Columns.Add("asset_uuid")
            ds_asset_data.Tables.Item(0).Columns.Add("asset_user_tag_ident")

            Dim event_row As DataRow = ds_asset_data.Tables.Item(0).NewRow

            event_row.Item("asset_UUID") = asset_uuid
            event_row.Item("asset_user_tag_ident") = asset_user_tag_ident

            ds_asset_data.Tables.Item(0).Rows.Add(event_row)

        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try

        Return ds_asset_data

    End Function
    ''' <summary>
    ''' Generate Event InfoS egment Data Value DataSet
    ''' </summary>
    ''' <param name="segment_uuid"></param>
    ''' <param name="segment_user_tag_ident"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function GenerateEventInfoSegmentDataValue(segment_uuid As String, segment_user_tag_ident As String) As DataSet
        ' Same shape as the asset variant, with segment columns in place of asset columns.
        Dim ds_asset_data As DataSet
        ds_asset_data = New DataSet("event_info")
        Try
            ds_asset_data.Tables.Add("info")

            ds_asset_data.Tables.Item(0).Columns.Add("segment_uuid")
            ds_asset_data.Tables.Item(0).Columns.Add("segment_user_tag_ident")

            Dim event_row As DataRow = ds_asset_data.Tables.Item(0).NewRow

            event_row.Item("segment_uuid") = segment_uuid
            event_row.Item("segment_user_tag_ident") = segment_user_tag_ident

            ds_asset_data.Tables.Item(0).Rows.Add(event_row)

        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try

        Return ds_asset_data
    End Function
    Private ReadOnly Property activeSelection() As Global.belmemex.util.selection.ActiveSelection
        Get
            ' Read through _refs on every access, like activeAsset.
            Return _refs.ActiveSelection
        End Get
    End Property

#Region "Member Variables"
    ''' <summary>
    ''' Late-bound data-access object; every server query in this class goes through it.
    ''' </summary>
    Private _pdo As Object
    Private _azureBus As Object
    ''' <summary>
    ''' The host form, used late-bound for broadcasts, component lookup, access checks and iterating
    ''' MDI children.
    ''' </summary>
    Private _ui As Object
    Private _formTestHistory As Object
    Private _detailedReportDS As DataSet

    Private _assemblyLocation As String

    ''' <summary>
    ''' Set by SiteChange, AssetChange and SegmentChange while the host UI broadcasts a change. The
    ''' matching notification methods check it so they do not run during the broadcast.
    ''' </summary>
    Private _inUpdate As Boolean = False


    Private _refs As ReferenceObjects
    Private _formDisplayer As FormDisplayer

    Private _models As models.Models
    Private _assets As assets.Assets
    Private _segments As segments.Segments
    Private _search As search.Search
    Private _warningSettings As alertalarm.WarningSettings
    Private _testSelection As tests.TestSelection
    Private _testHistory As tests.TestHistory
    Private _eacTestHistory As tests.EACTestHistory


#End Region

    ''' <summary>
    ''' selectionType is written as 2 by AssetSelectionNotification and as 1 by
    ''' SegmentSelectionNotification during an update. A new instance starts at 0.
    ''' </summary>
    Private Structure LastSelection
        Dim asset_UUID As String
        Dim asset_org_site As String
        Dim asset_segmentid As String
        Dim asset_segment_uuid As String
        Dim selectionType As Integer

    End Structure

End Class

End Namespace
