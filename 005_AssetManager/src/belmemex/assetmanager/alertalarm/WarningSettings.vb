' Opens the alert-alarm warning forms for an asset and keeps the related menus and assignments in
' step with the current selection. Each public entry point reads the active selection and asset
' through the shared ReferenceObjects and rejects unsuitable selections with a message. It then
' builds a form, hands it the UI and Pdo references, registers it with the UI and shows it
' modeless. AssetSettingsButton asks the Pdo for the asset's assignment summary and routes to
' GlobalSettings or AssetSettings, while AssetTemplate chooses between the template form and the
' consolidated view. AssignToAsset writes the warning reference and refreshes the tree and any
' open list forms, which are found through clsFormRef slots that each opening call overwrites.
Imports AssetManager.FarPoint.Win.Spread
Imports belmemex.util
Imports belmemex.util.Util
Imports AssetManager.belmemex.assetmanager.alertalarm

Namespace belmemex.assetmanager.alertalarm

    ''' <summary>
    ''' Holds no state besides the references object, so every call works from whatever asset is
    ''' selected at that moment.
    ''' </summary>
    Public Class WarningSettings

#Disable Warning IDE1006 ' Naming Styles

        ''' <summary>
        ''' Shared application references that supply UI, Pdo, ActiveSelection and ActiveAsset to
        ''' every method; the object is also passed on to the forms built here.
        ''' </summary>
        Private _refs As ReferenceObjects

        ''' <summary>
        ''' ByRef only affects the caller's variable. The constructor keeps the object itself, so
        ''' later changes to its selection are seen by every method.
        ''' </summary>
        Public Sub New(ByRef references As ReferenceObjects)
            _refs = references
        End Sub

        ''' <summary>
        ''' Opens the model-level warning form. With is_active_selc True, the arguments are ignored
        ''' and all values come from the active asset after the selection is checked. With False,
        ''' the arguments are used as given and no selection check runs. Here as_db_site comes
        ''' before as_db_id, which is the reverse of AssetSettings, so positional callers must match
        ''' each signature.
        ''' </summary>
        Public Sub GlobalSettings(Optional ByVal is_active_selc As Boolean = True, Optional ByVal asset_org_site As String = "", Optional ByVal asset_UUID As String = "", Optional ByVal template_name As String = "", Optional ByVal as_db_site As String = "", Optional ByVal as_db_id As String = "", Optional ByVal as_type_code As String = "")

#Enable Warning IDE1006 ' Naming Styles

            Dim model_db_site, model_id, Setas_db_id, Setas_db_site, Setas_type_code As String

            ' Exactly one asset node must be selected. Multi-select or a non-asset node ends the
            ' call with a message before any form is created.
            If is_active_selc = True Then
                If ActiveSelection.isMultiSelectMode Then
                    InformUser.Warning(MultiLang.Translate("Please Select only ONE Asset."), MultiLang.Translate("Asset Selection"))
                    Return
                Else
                    If ActiveSelection.NodeType <> "asset" Then
                        InformUser.NoAssetSelected(MultiLang.Translate("Warning Settings"), "You must first select an asset!")
                        Return
                    End If
                End If
            End If

            If is_active_selc = True Then
                model_id = ActiveAsset.asset_UUID
                model_db_site = ActiveAsset.asset_org_site
                Setas_db_id = ActiveAsset.as_db_id
                Setas_db_site = ActiveAsset.as_db_site
                Setas_type_code = ActiveAsset.as_type_code

                ' With Strings, = Nothing is true for both Nothing and an empty string, and And
                ' evaluates both sides. The call returns here only when the site is blank and the
                ' node is also not an asset.
                If model_db_site = Nothing And ActiveSelection.NodeType <> "asset" Then
                    InformUser.NoAssetSelected(MultiLang.Translate("Warning Settings"), "You must first select an asset!")
                    Return
                End If

            Else
                model_db_site = asset_org_site
                model_id = asset_UUID
                Setas_db_id = as_db_id
                Setas_db_site = as_db_site
                Setas_type_code = as_type_code
            End If

            ' A new form replaces whatever clsFormRef.ModelAA held. All five identifiers are set
            ' on it before init is called.
            clsFormRef.ModelAA = New FormModelAA(_refs)
            clsFormRef.ModelAA.model_db_site = model_db_site
            clsFormRef.ModelAA.model_id = model_id
            clsFormRef.ModelAA.Setas_db_id = Setas_db_id
            clsFormRef.ModelAA.Setas_db_site = Setas_db_site
            clsFormRef.ModelAA.Setas_type_code = Setas_type_code
            clsFormRef.ModelAA.init(1, False)

            ' The form is registered with the UI before it is shown. It is then listed among the
            ' open forms under its hash code with a translated title.
            _refs.UI.addform(clsFormRef.ModelAA)
            clsFormRef.ModelAA.Show(False)

            _refs.UI.openFormData.addForm(clsFormRef.ModelAA.GetHashCode(), MultiLang.Translate("Warning Settings"), clsFormRef.ModelAA)

        End Sub

#Disable Warning IDE1006 ' Naming Styles
        ''' <summary>
        ''' Opens the asset-level warning form. The asset comes from the active selection or, when
        ''' is_active_selc is False, from the arguments, and in that case the selection is not
        ''' checked. Here as_db_id precedes as_db_site, unlike GlobalSettings.
        ''' </summary>
        Public Sub AssetSettings(Optional ByVal is_active_selc As Boolean = True, Optional ByVal asset_org_site As String = "", Optional ByVal asset_UUID As String = "", Optional ByVal asset_name As String = "", Optional ByVal as_db_id As String = "", Optional ByVal as_db_site As String = "", Optional ByVal as_type_code As String = "")

#Enable Warning IDE1006 ' Naming Styles

            Dim model_db_site, model_id, asset_nme, Setas_db_id, Setas_db_site, Setas_type_code As String

            If is_active_selc = True Then
                If ActiveSelection.isMultiSelectMode Then
                    InformUser.Warning(MultiLang.Translate("Please Select only ONE Asset."), MultiLang.Translate("Warning Settings"))
                    Return
                Else
                    If ActiveSelection.NodeType <> "asset" Then
                        InformUser.NoAssetSelected(MultiLang.Translate("Warning Settings"), "You must first select an asset!")
                        Return
                    End If
                End If
            End If

            If is_active_selc = True Then
                model_id = ActiveAsset.asset_UUID
                model_db_site = ActiveAsset.asset_org_site
                ' The name is only used to extend the form title.
                asset_nme = ActiveAsset.name
                Setas_db_id = ActiveAsset.as_db_id
                Setas_db_site = ActiveAsset.as_db_site
                Setas_type_code = ActiveAsset.as_type_code

                If model_db_site = Nothing And ActiveSelection.NodeType <> "asset" Then
                    InformUser.NoAssetSelected(MultiLang.Translate("Warning Settings"), "You must first select an asset!")
                    Return
                End If

            Else
                model_db_site = asset_org_site
                model_id = asset_UUID
                asset_nme = asset_name
                Setas_db_id = as_db_id
                Setas_db_site = as_db_site
                Setas_type_code = as_type_code
            End If

            ' clsFormRef.AssetAA is pointed at the new form first. Reading its Text inside the
            ' With therefore gets this form's default title, and the asset name is appended to it
            ' after two spaces, a dash and two spaces.
            Dim assetAAForm As New FormAssetAA
            clsFormRef.AssetAA = assetAAForm
            With assetAAForm
                .asset_org_site = model_db_site
                .asset_UUID = model_id
                .setUiRef(_refs.UI)
                .setpdoRef(_refs.Pdo)
                .Setas_db_id = Setas_db_id
                .Setas_db_site = Setas_db_site
                .Setas_type_code = Setas_type_code
                .Text = clsFormRef.AssetAA.Text & "  -  " & asset_nme
                .References = _refs
                ' formInitialize runs last, after the site, ids, type code, UI, Pdo and References
                ' have all been set on the form.
                .formInitialize()
            End With

            _refs.UI.addform(assetAAForm)
            assetAAForm.Show(False)

            ' Unlike GlobalSettings, this method does not pass the open-forms title through
            ' MultiLang.
            _refs.UI.openFormData.addForm(assetAAForm.GetHashCode(), "Warning Settings", assetAAForm)

        End Sub

        ''' <summary>
        ''' Entry point for the settings button that picks the warning form for the selected asset.
        ''' For multi-select or a non-asset node it shows a message and does nothing else. An asset
        ''' whose lc_aa_local_as is "1" goes straight to AssetSettings; otherwise the Pdo's
        ''' assignment summary for that one asset decides.
        ''' </summary>
        Public Sub AssetSettingsButton()
            Dim check_data_set As DataSet
            Dim dsc_send_return_data As DataSet
            Dim dr As DataRow

            Dim mms_process As Integer
            Dim dsc_process_ok As Boolean = False

            If ActiveSelection.isMultiSelectMode Then
                InformUser.Warning(MultiLang.Translate("Please Select only ONE Asset."), MultiLang.Translate("Warning Settings"))
            Else
                If ActiveSelection.NodeType <> "asset" Then
                    InformUser.NoAssetSelected(MultiLang.Translate("Warning Settings"), "You must first select an asset!")
                Else
                    If ActiveAsset.lc_aa_local_as = "1" Then
                        AssetSettings()
                    Else
                        ' The summary query takes a dataset of site/UUID pairs, so the single
                        ' asset is wrapped as one row of the MultiAssetDataset table.
                        check_data_set = BelmemexDataset.GetMultiAssetDataset()
                        dr = check_data_set.Tables("MultiAssetDataset").NewRow()
                        dr("asset_org_site") = ActiveAsset.asset_org_site
                        dr("asset_UUID") = ActiveAsset.asset_UUID
                        check_data_set.Tables("MultiAssetDataset").Rows.Add(dr)

                        dsc_send_return_data = _refs.Pdo.GetAssetAssignmentSummaryList(check_data_set)

                        ' A Nothing result or an empty first table leaves dsc_process_ok False,
                        ' which leads to the exception below.
                        If Not dsc_send_return_data Is Nothing Then
                            If dsc_send_return_data.Tables(0).Rows.Count > 0 Then
                                dsc_process_ok = True
                            End If
                        End If

                        'there are 3 options for this setting
                        'Asset Level Settings
                        'Global Settings
                        'Pickup A Tempalte

                        If dsc_process_ok Then
                            ' Only the first row's warning_assignment_index is read. Values 1, 2
                            ' and 3 all open GlobalSettings, and any other value, such as 0, opens
                            ' AssetSettings. Both are called with their defaults, so they read the
                            ' active asset again and repeat the selection checks.
                            mms_process = dsc_send_return_data.Tables(0).Rows(0).Item("warning_assignment_index")
                            Select Case mms_process
                                Case 1
                                    GlobalSettings()
                                Case 2, 3
                                    GlobalSettings()
                                Case Else
                                    AssetSettings()
                            End Select
                        Else
                            ' There is no Catch in this method, so the translated exception goes
                            ' up to the caller.
                            Throw New Exception(MultiLang.Translate("An error occurred while gathering data"))
                        End If
                    End If
                End If
            End If

        End Sub

        ''' <summary>
        ''' Opens the template assignment form for an asset given by the caller rather than the
        ''' active selection, and links the form back to calling_test_history_form. Outside Field
        ''' Tester mode the user needs right 17. An asset created from a model is refused with a
        ''' message.
        ''' </summary>
        Public Sub AssetTemplate(ByVal as_db_site As String, ByVal as_db_id As String, ByVal as_type_code As String, ByVal calling_test_history_form As Object, ByVal asset_uuid As String, ByVal asset_org_site As String,
                                 ByVal asset_name As String)

            Dim check_for_model As Boolean = False
            Dim model_id, model_db_site, asset_nme As String
            Dim dsc_selected_asset As DataSet

            model_id = asset_uuid
            model_db_site = asset_org_site
            asset_nme = asset_name

            If ActiveSelection.appMode <> AppMode.FieldTester Then
                If Not ActiveSelection.agentrights.checkRights(17, "") Then
                    InformUser.Info(MultiLang.Translate("You do not have sufficient rights to assign assets to templates."), MultiLang.Translate("Insufficient Rights"))
                    Exit Sub
                End If
            End If

            ' Reads the asset's record to find out whether it was created from a model. The first
            ' row of the first table is expected to exist; an empty result makes Rows(0) throw.
            dsc_selected_asset = _refs.Pdo.getAssetsList(model_db_site, asset_uuid)

            ' DBNull counts as not model-created. Only the exact value "1" blocks the template.
            If Not dsc_selected_asset.Tables(0).Rows(0).Item("lc_model_created") Is DBNull.Value Then
                If dsc_selected_asset.Tables(0).Rows(0).Item("lc_model_created") = "1" Then
                    check_for_model = True
                End If
            End If

            If check_for_model Then
                InformUser.Info(MultiLang.Translate("The asset selected is created from a model and cannot be assigned to a template."), MultiLang.Translate("Assign Warning Settings"))
            Else
                Dim formTempWarningSettings As New FormTempWarningSettings(_refs)

                formTempWarningSettings.asset_org_site = model_db_site
                formTempWarningSettings.asset_UUID = model_id

                formTempWarningSettings.setUiRef(_refs.UI)
                formTempWarningSettings.setAssetInterface = AssetInterface.GetInstance()
                formTempWarningSettings.setpdoRef(_refs.Pdo)
                ' The title example: the default text, four spaces, the name, three spaces, then
                ' site : id, giving something like "<default>    Pump   S1 : 42".
                formTempWarningSettings.Text = formTempWarningSettings.Text & "    " & asset_nme & "   " & model_db_site & " : " & model_id

                _refs.UI.addform(formTempWarningSettings)

                ' The back reference is set after the form is registered and before
                ' FormInitialize. No template list is passed (Nothing), unlike the parameterless
                ' overload, which hands over the list it already fetched.
                formTempWarningSettings.testHistoryRef = CType(calling_test_history_form, Object)
                formTempWarningSettings.FormInitialize(as_db_site, as_db_id, as_type_code, Nothing)
                formTempWarningSettings.Show(False)
            End If

        End Sub

        ''' <summary>
        ''' Assigns a warning template to the selected asset or assets, or sends the selection to
        ''' the consolidated Asset Warning Assignment view. Two flags steer the flow:
        ''' showExistingTemplates stays True only while a template can still be offered, and
        ''' AsssignConsolidated turns True only when the user accepts the consolidated view.
        ''' Selectionmode records why templates were refused: 0 for mixed types and 1 for a
        ''' model-created asset.
        ''' </summary>
        Public Sub AssetTemplate()

            Dim model_id, model_db_site, asset_nme As String
            Dim as_db_id As String = ""
            Dim as_db_site As String = ""
            Dim as_type_code As String = ""
            Dim showExistingTemplates As Boolean = True
            Dim AsssignConsolidated As Boolean = False
            Dim Selectionmode As Integer
            Dim multiAssetAssetDataset As DataSet = Nothing
            Dim multiAssetTemplateDataset As DataSet = Nothing
            Dim multiAssetConsolidatedDataset As DataSet = Nothing

            ' Rights are checked only outside Field Tester mode. In Field Tester mode every user
            ' may continue.
            If ActiveSelection.appMode <> AppMode.FieldTester Then
                If Not ActiveSelection.agentrights.checkRights(17, "") Then
                    InformUser.Info(MultiLang.Translate("You do not have sufficient rights to assign assets to templates."), MultiLang.Translate("Insufficient Rights"))
                    Exit Sub
                End If
            End If

            If ActiveSelection.NodeType <> "asset" Then
                InformUser.NoAssetSelected(MultiLang.Translate("Assign Warning Settings"), "You must first select an asset!")
                Exit Sub
            End If

            ' This is the multi-select path. A single selection takes the Else branch and reads
            ' the active asset instead.
            If ActiveSelection.isMultiSelectMode Then
                If isFieldTesterLocal() Then
                    InformUser.Warning(MultiLang.TranslateFormat("Multi-select is not allowed in Field Tester Local.{0}Please select a single motor and try again.", Environment.NewLine), MultiLang.Translate("Assign Warning Settings"))
                    Exit Sub
                End If
                ' Counts distinct as_type_code values and stops at 2. For types A, A, B the
                ' counter is 1 after the first row and reaches 2 at the third, where the loop
                ' exits. A blank type leaves checkType empty, so the next row seeds it again and
                ' also adds to the counter. Without the column the check is skipped and the types
                ' are treated as matching.
                If ActiveSelection.UIMultiSelectionDataSet.Tables(0).Columns.Contains("as_type_code") Then
                    Dim checkType As String = ""
                    Dim counter As Integer = 0
                    For r = 0 To ActiveSelection.UIMultiSelectionDataSet.Tables(0).Rows.Count - 1
                        If checkType = "" Then
                            checkType = ActiveSelection.UIMultiSelectionDataSet.Tables(0).Rows(r).Item("as_type_code")
                            counter += 1
                        Else
                            If Not ActiveSelection.UIMultiSelectionDataSet.Tables(0).Rows(r).Item("as_type_code") = checkType Then
                                counter += 1
                                Exit For
                            End If
                        End If
                    Next

                    ' Mixed types rule out a template. The user may switch to the consolidated
                    ' view; otherwise both flags end up False and nothing opens.
                    If counter > 1 Then
                        Selectionmode = 0
                        showExistingTemplates = False
                        If MessageBox.Show(MultiLang.TranslateFormat("Assets of the different types are selected. Template cannot be assigned.{0}Do you wish to use the 'Asset Warning Assignment' to sort the assets selected?", Environment.NewLine), MultiLang.Translate("Different Asset Types Selected"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                            AsssignConsolidated = True
                        End If
                    End If
                End If

                ' Fetched for every multi-selection, because both the consolidated view and the
                ' model-created check below use it. A copy of the selection dataset is passed.
                multiAssetConsolidatedDataset = _refs.Pdo.getAssetAssignmentSummaryList(ActiveSelection.UIMultiSelectionDataSet.Copy())

                If Not AsssignConsolidated Then
                    If showExistingTemplates Then
                        ' Checked only when the types matched. Any row with lc_model_created=1
                        ' blocks the template for the whole selection.
                        Dim foundRows = multiAssetConsolidatedDataset.Tables(0).Select("lc_model_created=1")
                        If foundRows.Length > 0 Then
                            Selectionmode = 1
                            showExistingTemplates = False
                            If MessageBox.Show(MultiLang.TranslateFormat("One or more assets selected is created from a model. Template cannot be assigned.{0}Do you wish to use the 'Asset Warning Assignment' to sort the assets selected?", Environment.NewLine), MultiLang.Translate("Model created asset selected"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                                AsssignConsolidated = True
                            End If
                        End If
                    End If
                End If

                ' The first selected row supplies site, id, name and, when the column exists, type
                ' for the template lookup.
                ' A DBNull in any of these columns makes CType throw.
                multiAssetAssetDataset = ActiveSelection.UIMultiSelectionDataSet.Copy()

                model_db_site = CType(multiAssetAssetDataset.Tables(0).Rows(0).Item("asset_org_site"), String)
                ' asset_UUID goes through ToString, so unlike the other columns a DBNull there
                ' gives an empty string instead of an exception.
                model_id = multiAssetAssetDataset.Tables(0).Rows(0).Item("asset_UUID").ToString()
                asset_nme = CType(multiAssetAssetDataset.Tables(0).Rows(0).Item("name"), String)
                If multiAssetAssetDataset.Tables(0).Columns.Contains("as_type_code") Then
                    as_type_code = CType(multiAssetAssetDataset.Tables(0).Rows(0).Item("as_type_code"), String)
                End If
                as_db_site = CType(multiAssetAssetDataset.Tables(0).Rows(0).Item("as_db_site"), String)
                as_db_id = CType(multiAssetAssetDataset.Tables(0).Rows(0).Item("as_db_id"), String)
            Else
                ' For a single selection, the active asset supplies the same six values.
                as_type_code = ActiveAsset.as_type_code
                model_db_site = ActiveAsset.asset_org_site
                model_id = ActiveAsset.asset_UUID
                asset_nme = ActiveAsset.name
                as_db_site = ActiveAsset.as_db_site
                as_db_id = ActiveAsset.as_db_id
            End If

            ' The template list is fetched only while a template is still possible, so neither
            ' refusal path queries it.
            If Not AsssignConsolidated Then
                If showExistingTemplates Then
                    'check for templates that are available to assign
                    multiAssetTemplateDataset = _refs.Pdo.GetUserAAByAsTypeList(as_db_site, as_db_id, as_type_code)

                    ' Only rows whose user_defined is 'true' count as assignable templates. When
                    ' there are none, the user is told and neither the form nor the view opens.
                    If multiAssetTemplateDataset.Tables(0).Select("user_defined='true'").Length = 0 Then
                        'setters
                        showExistingTemplates = False
                        AsssignConsolidated = False
                        InformUser.Info(MultiLang.Translate("There are no templates of this asset type available. Template cannot be assigned."), MultiLang.Translate("No templates available"))
                    End If
                End If
            End If

            ' The consolidated view receives the summary dataset together with the reason code in
            ' Selectionmode.
            If AsssignConsolidated Then
                AssetInterface.GetInstance().ShowConsolidatedView(multiAssetConsolidatedDataset, Selectionmode)
            Else
                If showExistingTemplates Then
                    Dim formTempWarningSettings As New FormTempWarningSettings(_refs)
                    ' In multi-select the title is generic, and only the first selected row's site
                    ' and UUID are set on the form.
                    If ActiveSelection.isMultiSelectMode Then
                        formTempWarningSettings.Text = formTempWarningSettings.Text & " - Multiple Asset Selection"
                    Else
                        formTempWarningSettings.Text = formTempWarningSettings.Text & " - " & asset_nme
                    End If
                    formTempWarningSettings.asset_org_site = model_db_site
                    formTempWarningSettings.asset_UUID = model_id

                    formTempWarningSettings.setUiRef(_refs.UI)
                    formTempWarningSettings.setAssetInterface = AssetInterface.GetInstance()
                    formTempWarningSettings.setpdoRef(_refs.Pdo)

                    _refs.UI.addform(formTempWarningSettings)

                    ' The template dataset fetched above is handed in, so the form receives the
                    ' same list that passed the user_defined check.
                    formTempWarningSettings.FormInitialize(as_db_site, as_db_id, as_type_code, multiAssetTemplateDataset)
                    formTempWarningSettings.Show(False)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Opens the template editing form for the active asset. Unlike AssetTemplate, it checks
        ''' only the node type, not rights or multi-select.
        ''' </summary>
        Public Sub EditAssetTemplate()

            If ActiveSelection.NodeType <> "asset" Then
                InformUser.NoAssetSelected(MultiLang.Translate("User Warning Templates"), "You must first select an asset!")
                Exit Sub
            End If
            Dim formEditTempWarningSettings As New FormEditTempWarningSettings(_refs)

            formEditTempWarningSettings.asset_org_site = ActiveAsset.asset_org_site
            formEditTempWarningSettings.asset_UUID = ActiveAsset.asset_UUID

            formEditTempWarningSettings.setUiRef(_refs.UI)
            formEditTempWarningSettings.setpdoRef(_refs.Pdo)
            formEditTempWarningSettings.Text = formEditTempWarningSettings.Text

            _refs.UI.addform(formEditTempWarningSettings)
            formEditTempWarningSettings.Show(False)

        End Sub

        ''' <summary>
        ''' Opens the template manager. Its site comes from the active selection's site code, not
        ''' from the asset, and no node-type check runs. setAssetInterface is set before init, and
        ''' the form is kept in clsFormRef.ManageTemplates, which AssignToAsset uses to refresh its
        ''' list.
        ''' </summary>
        Public Sub ManageTemplates()

            Dim formManageTemplates As New FormManageTemplates(_refs)

            formManageTemplates.asset_org_site = ActiveSelection.site.site_code
            formManageTemplates.asset_UUID = ActiveAsset.asset_UUID

            _refs.UI.addform(formManageTemplates)

            formManageTemplates.setAssetInterface = AssetInterface.GetInstance()
            formManageTemplates.init()

            clsFormRef.ManageTemplates = formManageTemplates
            clsFormRef.ManageTemplates.Show(False)

            _refs.UI.openFormData.addForm(clsFormRef.ManageTemplates.GetHashCode(), "Manage Templates", clsFormRef.ManageTemplates)

        End Sub

        ''' <summary>
        ''' Shows or hides the global and asset warning-settings menu items to match how the
        ''' selected assets are assigned. Items are found by name in an untyped array and used
        ''' late-bound. Any exception, including setting a property on an item left as Nothing
        ''' because it was not found, is caught and reported as a program error.
        ''' </summary>
        Public Sub EnableDisableViewingMenuForSelectedAsset(ByRef menu_item_ref_array_list As Object)

            Dim show_global_settings_menu As Object = Nothing
            Dim show_model_settings_menu As Object = Nothing
            Dim show_asset_settings_menu As Object = Nothing

            Try
                ' An empty or non-asset selection leaves the menus untouched.
                If ActiveSelection.NodeType Is Nothing Then Exit Sub
                If ActiveSelection.NodeType.ToLower <> "asset" Then Exit Sub

                ' Find the menu item reference objects for the global, model and asset settings
                For n As Integer = 0 To menu_item_ref_array_list.length - 1
                    If menu_item_ref_array_list(n) Is Nothing = False Then
                        If menu_item_ref_array_list(n).name Is Nothing = False Then
                            Select Case menu_item_ref_array_list(n).name.ToString()
                                Case "showGlobalWarningSettings"
                                    show_global_settings_menu = menu_item_ref_array_list(n)
                                Case "showModelWarningSettings"
                                    show_model_settings_menu = menu_item_ref_array_list(n)
                                Case "showWarningSettings"
                                    show_asset_settings_menu = menu_item_ref_array_list(n)
                            End Select
                        End If
                    End If
                Next

                Dim warning_assignment_index As String = ""
                Dim assigned_asset_warning As String = ""
                Dim same_assignment_index As Boolean = True
                Dim local_as_or_check As Boolean = False
                Dim dsc_selected_asset_models As DataSet
                Dim drc_as_local_list() As DataRow

                ' Multi-select uses a copy of the selection dataset; a single asset is looked up
                ' through the Pdo. Either dataset then goes to getAssetModelList to find model
                ' links.
                If ActiveSelection.isMultiSelectMode Then
                    dsc_selected_asset_models = ActiveSelection.UIMultiSelectionDataSet.Copy()
                Else
                    dsc_selected_asset_models = _refs.Pdo.getAssetsList(ActiveAsset.asset_org_site, ActiveAsset.asset_UUID)
                End If

                Dim dsc_asset_list = _refs.Pdo.getAssetModelList(dsc_selected_asset_models)

                ' Each row yields a code. It is "1" when lc_aa_local_as holds a value other than
                ' "0". Otherwise it is "2" when the asset's UUID appears in the model list and "0"
                ' when it does not. For example, a row with lc_aa_local_as DBNull and a matching
                ' model row gives "2".
                For n As Integer = 0 To dsc_selected_asset_models.Tables(0).Rows.Count - 1
                    assigned_asset_warning = "1"
                    local_as_or_check = False
                    If dsc_selected_asset_models.Tables(0).Rows(n).Item("lc_aa_local_as") Is DBNull.Value Then
                        local_as_or_check = True
                    ElseIf dsc_selected_asset_models.Tables(0).Rows(n).Item("lc_aa_local_as") = "0" Then
                        local_as_or_check = True
                    End If

                    If local_as_or_check Then
                        drc_as_local_list = dsc_asset_list.Tables(0).Select("asset_UUID='" & dsc_selected_asset_models.Tables(0).Rows(n).Item("asset_UUID").ToString() & "'")
                        If drc_as_local_list.Length > 0 Then
                            If Not drc_as_local_list(0).Item("lc_model_created") Is DBNull.Value Then
                                If drc_as_local_list(0).Item("lc_model_created") = "1" Then
                                    local_as_or_check = False
                                End If
                            End If
                            assigned_asset_warning = "2"
                        Else
                            assigned_asset_warning = "0"
                        End If
                    End If

                    ' The first code seeds warning_assignment_index. The first row that differs
                    ' clears same_assignment_index and stops the loop; codes 2, 2, 0 stop at the
                    ' third row.
                    If warning_assignment_index = "" Then
                        warning_assignment_index = assigned_asset_warning
                    ElseIf warning_assignment_index <> assigned_asset_warning Then
                        same_assignment_index = False
                        Exit For
                    End If
                Next

                ' The global item is always enabled; only the visibility of the items varies
                ' below.
                show_global_settings_menu.Enabled = True

                ' Code 0 shows only the global item and code 2 shows only the asset item. Code 1,
                ' any other value and a mixed selection hide both.
                If same_assignment_index Then
                    Select Case warning_assignment_index
                        Case "0"
                            show_global_settings_menu.visible = True
                            show_asset_settings_menu.visible = False
                        Case "1"
                            show_global_settings_menu.visible = False
                            show_asset_settings_menu.visible = False
                        Case "2"
                            show_asset_settings_menu.visible = True
                            show_global_settings_menu.visible = False
                        Case Else
                            show_global_settings_menu.visible = False
                            show_asset_settings_menu.visible = False
                    End Select
                Else
                    show_global_settings_menu.visible = False
                    show_asset_settings_menu.visible = False
                End If

            Catch ex As Exception
                ' The error is logged through Debug and the user sees a translated message. The
                ' menus keep whatever state they had reached before the failure.
                Debug.DisplayError(ex, "setting warning settings")
                InformUser.ProgramError(MultiLang.Translate("Error in checking default alarm setting"), MultiLang.Translate("Alarm Template"))
            End Try

        End Sub

        ''' <summary>Assigns the warnings to the asset of the active selection.</summary>
        Public Sub AssignToAsset()
            If ActiveSelection.NodeType <> "asset" Then
                InformUser.NoAssetSelected(MultiLang.Translate("Warning Settings"))
                Exit Sub
            End If
            Dim asset = ActiveAsset
            AssignToAsset(asset.asset_org_site, asset.asset_UUID, asset.as_db_site, asset.as_db_id, asset.as_type_code)
        End Sub

        ''' <summary>
        ''' Switches one asset to asset-level warning settings. The steps run in order: the warning
        ''' reference is written with 2 as its first argument and the active site's code as its
        ''' last, the asset's model link is removed, then the tree node and any open Model Manager
        ''' or Manage Templates lists are refreshed. An exception at any step skips the remaining
        ''' steps and shows an error instead.
        ''' </summary>
        Public Sub AssignToAsset(ByVal asset_org_site As String, ByVal asset_UUID As String, ByVal as_db_site As String, ByVal as_db_id As String, ByVal as_type_code As String)
            Dim drc_delete_model As DataRow
            Dim dst_delete_model As DataSet

            Try
                _refs.Pdo.setAssetWarningReference(2, asset_org_site, asset_UUID, as_db_site, as_db_id, as_type_code, , ActiveSelection.site.site_code)

                ' removeAssetModel takes the same one-row site/UUID dataset shape that
                ' AssetSettingsButton builds for the summary query.
                dst_delete_model = BelmemexDataset.GetMultiAssetDataset()
                drc_delete_model = dst_delete_model.Tables("MultiAssetDataset").NewRow()
                drc_delete_model("asset_org_site") = asset_org_site
                drc_delete_model("asset_UUID") = asset_UUID
                dst_delete_model.Tables("MultiAssetDataset").Rows.Add(drc_delete_model)

                _refs.Pdo.removeAssetModel(dst_delete_model)

                AssetInterface.GetInstance().UpdateTreeNode("asset", asset_UUID, asset_org_site, as_db_site, as_db_id, as_type_code)
                ' A list is refreshed only when its clsFormRef slot holds a form.
                If clsFormRef.FormModelManager IsNot Nothing Then
                    clsFormRef.FormModelManager.setAssetList("", True)
                End If

                If clsFormRef.ManageTemplates IsNot Nothing Then
                    clsFormRef.ManageTemplates.setAssetList("", True)
                End If

            Catch ex As Exception
                Debug.DisplayError(ex, "")
                InformUser.ProgramError(MultiLang.Translate("Error assigning warning to asset."), MultiLang.Translate("Assign Warning"))
            End Try
        End Sub

        ''' <summary>
        ''' Each access reads _refs again, so the methods see the selection as it is at that moment.
        ''' </summary>
        Private ReadOnly Property ActiveSelection() As Global.belmemex.util.selection.ActiveSelection
            Get
                Return _refs.ActiveSelection
            End Get
        End Property

        Private ReadOnly Property ActiveAsset() As Global.belmemex.util.selection.Asset
            Get
                Return _refs.ActiveAsset
            End Get
        End Property

        ''' <summary>
        ''' Checks the UI's own app mode, whereas the rights checks use ActiveSelection.appMode.
        ''' </summary>
        Private Function isFieldTesterLocal() As Boolean
            If _refs.UI.GetAppMode = Global.belmemex.util.AppMode.FieldTesterLocal Then
                Return True
            Else
                Return False
            End If
        End Function

    End Class

End Namespace
