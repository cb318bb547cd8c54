' Opens the model screens (add, nameplate, manager and the two warning-settings forms), after
' checking agent rights or navigation component access. Every method reads its UI, data access,
' active selection and active asset through the ReferenceObjects given to the constructor, so
' those references must be set before any call. Open forms are kept in shared clsFormRef slots;
' Add and Manager reuse an open form, while NamePlate and WarningSettings replace the slot on each
' call. WarningSettingsAsset checks the selection against type and model-origin rules, then opens
' either the consolidated assignment view or FormModelWarningSettings.
Imports belmemex.util
Imports belmemex.util.MultiLang
Imports belmemex.util.selection
Imports belmemex.util.authorization

Namespace belmemex.assetmanager.models
Public Class Models

    ''' <summary>
    ''' Source of the UI, Pdo, ActiveSelection and ActiveAsset used by every method and private
    ''' property below; a Nothing value makes any method fail on first use.
    ''' </summary>
    Private _refs As ReferenceObjects
    Sub New(ByRef references As ReferenceObjects)
        _refs = references
    End Sub

    ''' <summary>
    ''' Needs the MODELS_CREATE right. Keeps one add-model window: a second call only brings the
    ''' existing one to the front.
    ''' </summary>
    Public Sub Add()

        If Not AgentRights.checkRights(AgentRights.Rights.MODELS_CREATE) Then
            InformUser.Info(Translate("Not authorized to create new models for this site."), Translate("Not Authorized"))
        Else

            If Not clsFormRef.FormAddModel Is Nothing Then
                ' The slot is cast to Form only to reach BringToFront.
                CType(clsFormRef.FormAddModel, Form).BringToFront()
            Else
                Try

                    clsFormRef.FormAddModel = New FormAddModel(_refs)
                    clsFormRef.FormAddModel.formInitialize()
                    clsFormRef.FormAddModel.Show()
                Catch ex As Exception
                    ' Clearing the slot after a failed construction or initialisation lets the
                    ' next call build a fresh form instead of trying to bring a broken one
                    ' forward.
                    Debug.DisplayError(ex, "")
                    clsFormRef.FormAddModel = Nothing
                End Try
            End If

        End If

    End Sub
    ''' <summary>
    ''' Opens a read-only FormAddModel for the model in the first row of o's first table. o is late
    ''' bound, so it must expose tables(0).rows(0) with the six columns read below; an empty table
    ''' or missing column throws and is caught below. No rights check is made here, and any earlier
    ''' nameplate form in the slot is replaced.
    ''' </summary>
    Public Sub NamePlate(ByRef o As Object)
        Try

            clsFormRef.FormModelNamePlate = New FormAddModel(_refs)

            Dim dr As Object = o.tables(0).rows(0)
            clsFormRef.FormModelNamePlate.setModelID = dr.item("model_id")
            clsFormRef.FormModelNamePlate.setModelDBSite = dr.item("model_db_site")
            clsFormRef.FormModelNamePlate.setModelDBID = dr.item("model_db_id")
            clsFormRef.FormModelNamePlate.setAssetDBSite = dr.item("as_db_site")
            clsFormRef.FormModelNamePlate.setAssetDBID = dr.item("as_db_id")
            clsFormRef.FormModelNamePlate.setAssetTypeCode = dr.item("as_type_code")
            dr = Nothing

            ' All identifiers and the read-only flag are set before formInitialize, so they are in
            ' place when initialisation runs.
            clsFormRef.FormModelNamePlate.setReadOnly = True
            clsFormRef.FormModelNamePlate.formInitialize()
            clsFormRef.FormModelNamePlate.Text = Translate("Model Nameplate")
            clsFormRef.FormModelNamePlate.Show()
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            clsFormRef.FormModelNamePlate = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Internal or development-mode UIs skip the component access check; all others need access to
    ''' lvModelManagerAM, and a denied check exits quietly.
    ''' </summary>
    Public Sub Manager()
        If (_refs.UI.IsInternal Or _refs.UI.DevelopmentMode) = False Then
            If Not _refs.UI.checkComponentAccess(navComponents.lvModelManagerAM, True) Then
                Exit Sub
            End If
        End If
        ' The same agentrights object that the AgentRights property returns, so this matches the
        ' rights check in Add.
        If Not ActiveSelection.agentrights.checkRights(AgentRights.Rights.MODELS_CREATE) Then
            InformUser.Info(Translate("Not authorized to manage models for this site."), Translate("Not Authorized"))
        Else

            If Not clsFormRef.FormModelManager Is Nothing Then
                CType(clsFormRef.FormModelManager, Form).BringToFront()
            Else
                Try

                    clsFormRef.FormModelManager = New FormManageModels(_refs)
                    clsFormRef.FormModelManager.setUiRef(_refs.UI)
                    _refs.UI.addform(clsFormRef.FormModelManager)
                    clsFormRef.FormModelManager.setpdoRef(_refs.Pdo)
                    clsFormRef.FormModelManager.setAssetInterface = AssetInterface.GetInstance
                    ' The active asset's model id is passed on only when it is not Nothing; an
                    ' empty string still counts as a value and is passed.
                    If IsNothing(ActiveAsset.model.model_id) = False Then
                        clsFormRef.FormModelManager.set_external_model_id = ActiveAsset.model.model_id
                    End If

                    clsFormRef.FormModelManager.formInitialize(False)
                    clsFormRef.FormModelManager.Show()
                    ' Registers the open form keyed by its hash code so the UI can list it among
                    ' open forms.
                    _refs.UI.openFormData.addForm(clsFormRef.FormModelManager.GetHashCode, "Manage Models", clsFormRef.FormModelManager)

                Catch ex As Exception
                    Debug.DisplayError(ex, "")
                    clsFormRef.FormModelManager = Nothing
                End Try
            End If
        End If
    End Sub


    ''' <summary>
    ''' Opens model warning settings for one asset. With IsActiveSelc the identifiers come from the
    ''' active asset's model; otherwise they come from the optional parameters as given, and all of
    ''' them default to empty strings.
    ''' </summary>
    Public Sub WarningSettings(Optional ByVal IsActiveSelc As Boolean = True, Optional ByVal model_db_site As String = "", Optional ByVal model_db_id As String = "",
                               Optional ByVal model_id As String = "", Optional ByVal model_name As String = "", Optional ByVal as_db_site As String = "",
                               Optional ByVal as_db_id As String = "", Optional ByVal as_type_code As String = "")
        Dim modelDbSite As String
        Dim modelIdent As String
        Dim modelDbId As String
        Dim assetName As String
        Dim asDbId As String
        Dim asDbSite As String
        Dim asTypeCode As String

        ' Same access rule as Manager: only non-internal, non-development UIs need
        ' lvModelManagerAM access.
        If Not (_refs.UI.IsInternal Or _refs.UI.DevelopmentMode) Then
            If Not _refs.UI.checkComponentAccess(navComponents.lvModelManagerAM, True) Then
                Exit Sub
            End If
        End If

        ' Selection checks apply only to the active-selection path: a multi-selection or a
        ' non-asset node ends the call with a message.
        If IsActiveSelc Then
            If ActiveSelection.isMultiSelectMode Then
                InformUser.Warning(Translate("Please Select only ONE Asset."), Translate("Asset Selection"))
                Exit Sub
            End If
            If Not ActiveSelection.NodeType = "asset" Then
                InformUser.NoAssetSelected(Translate("Warning Settings"))
                Exit Sub
            End If
        End If

        If IsActiveSelc Then
            modelIdent = ActiveAsset.model.model_id
            modelDbSite = ActiveAsset.model.model_db_site
            modelDbId = ActiveAsset.model.model_db_id
            assetName = ActiveAsset.model.user_tag_ident
            asDbId = ActiveAsset.model.as_db_id
            asDbSite = ActiveAsset.model.as_db_site
            asTypeCode = ActiveAsset.model.as_type_code
            If modelDbSite = Nothing And ActiveSelection.NodeType <> "asset" Then
                InformUser.NoAssetSelected(Translate("Warning Settings"))
                Exit Sub
            End If
        Else
            modelDbSite = model_db_site
            modelIdent = model_id
            modelDbId = model_db_id
            assetName = model_name
            asDbId = as_db_id
            asDbSite = as_db_site
            asTypeCode = as_type_code
        End If

        ' A new FormModelAA is built on every call and replaces whatever the ModelAA slot held
        ' before.
        clsFormRef.ModelAA = New FormModelAA(_refs)
        clsFormRef.ModelAA.model_db_site = modelDbSite
        clsFormRef.ModelAA.model_id = modelIdent
        clsFormRef.ModelAA.model_db_id = modelDbId
        clsFormRef.ModelAA.Setas_db_id = asDbId
        clsFormRef.ModelAA.Setas_db_site = asDbSite
        clsFormRef.ModelAA.Setas_type_code = asTypeCode


        ' The asset name is appended to the form's own caption, for example a caption "Model" and
        ' asset "P-101" gives "Model  -  P-101".
        clsFormRef.ModelAA.Text = clsFormRef.ModelAA.Text & "  -  " & assetName
        ' The identifiers above are set before init.
        clsFormRef.ModelAA.init()
        _refs.UI.addform(clsFormRef.ModelAA)
        clsFormRef.ModelAA.Show()

        _refs.UI.openFormData.addForm(clsFormRef.ModelAA.GetHashCode, Translate("Warning Settings"), clsFormRef.ModelAA)

    End Sub

    ''' <summary>
    ''' Assigns model warning settings to one asset or to the current multi-selection. Conflicts in
    ''' the selection lead to a Yes/No prompt: Yes (as_same_model) opens the consolidated assignment
    ''' view, No ends the call without opening anything.
    ''' </summary>
    Public Sub WarningSettingsAsset(Optional ByVal use_active_selection As Boolean = True, Optional ByVal asset_org_site As String = "",
                                    Optional ByVal asset_UUID As String = "", Optional ByVal as_db_site As String = "",
                                    Optional ByVal as_db_id As String = "", Optional ByVal as_type_code As String = "", Optional ByVal asset_name As String = "")

        Dim assetOrgSite As String
        Dim assetUuid As String
        Dim asDbSite As String
        Dim asDbId As String
        Dim as_type As Integer
        Dim assetName As String
        Dim selectionmode As String
        Dim msg As String

        Dim title As String = Translate("Assign Model Warning Settings")
        Dim models_ok As Boolean = True
        Dim as_same_model As Boolean = False
        Dim selection_type As Integer
        Dim useConsolidatedView As Boolean = False
        Dim DsList As DataSet

        ' The assign right is not checked in FieldTester app mode.
        If ActiveSelection.appMode <> AppMode.FieldTester Then
            If Not ActiveSelection.agentrights.checkRights(AgentRights.Rights.MODELS_ASSIGNASSETS) Then
                InformUser.Info(Translate("You do not have sufficient rights to assign assets to models."), Translate("Insufficient Rights"))
                Exit Sub
            End If
        End If

        If Not use_active_selection Then
            assetOrgSite = asset_org_site
            assetUuid = asset_UUID
            asDbSite = as_db_site
            asDbId = as_db_id
            ' as_type_code must be numeric text on this path; CType throws on an empty or
            ' non-numeric value, and nothing here catches it.
            as_type = CType(as_type_code, Integer)
            assetName = asset_name
            selectionmode = 0
        Else

            assetOrgSite = ActiveAsset.asset_org_site
            assetUuid = ActiveAsset.asset_UUID
            asDbSite = ActiveAsset.as_db_site
            asDbId = ActiveAsset.as_db_id
            as_type = ActiveAsset.as_type_code
            assetName = ActiveAsset.name
            selectionmode = ActiveSelection.UISelectionMode

            ' The node type is checked after the active asset's fields are read, so those reads
            ' happen even when the call then exits.
            If Not ActiveSelection.NodeType = "asset" Then
                InformUser.NoAssetSelected(title)
                Exit Sub
            End If

        End If


        If selectionmode = enumarationSelectionMode.multi_selection Then
            ' Uses the UI app mode (see isFieldTesterLocal), not the ActiveSelection.appMode
            ' tested above.
            If Me.isFieldTesterLocal() Then
                msg = TranslateFormat("Multi-select is not allowed in Field Tester Local.{0}Please select a single motor and try again.", Environment.NewLine)
                InformUser.Warning(msg, title)
                Exit Sub
            Else
                ' The summary is built from a copy of the selection dataset; it is later used for
                ' the model-origin check and as the data for the consolidated view.
                DsList = _refs.Pdo.getAssetAssignmentSummaryList(ActiveSelection.UIMultiSelectionDataSet.Copy)
                Dim type_code As String = ""
                ' The first row's type code is the reference and the first mismatch stops the
                ' loop. Example: codes 3, 3, 5 stop at the third row, set models_ok False and
                ' prompt the user; selection_type 0 marks this type conflict.
                For i As Integer = 0 To ActiveSelection.UIMultiSelectionDataSet.Tables(0).Rows.Count - 1
                    If type_code = "" Then
                        type_code = ActiveSelection.UIMultiSelectionDataSet.Tables(0).Rows(i).Item("as_type_code")
                    Else
                        If Not ActiveSelection.UIMultiSelectionDataSet.Tables(0).Rows(i).Item("as_type_code") = type_code Then

                            models_ok = False

                            selection_type = 0
                            msg = TranslateFormat("One or more assets selected does not have a model of its type. Models cannot be assigned.{0}Do you wish to use the 'Asset Warning Assignment' to sort the assets selected?", Environment.NewLine)
                            title = Translate("No Model Type Available")
                            Dim result As Integer = MessageBox.Show(msg, title, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                            If result = DialogResult.Yes Then
                                as_same_model = True
                            End If
                            Exit For

                        End If
                    End If
                Next

            End If

        Else
            ' Single selection has no summary yet; it is fetched further down from the asset list.
            DsList = Nothing

        End If

        If models_ok Then
            ' In multi-selection the type looked up is the active asset's as_type (read above),
            ' not the type of each selected row.
            Dim ModelList As DataSet = _refs.Pdo.getModelListByAsType(as_type)

            If ModelList.Tables(0).Rows.Count = 0 Then
                msg = Translate("There are no models available for this asset type.")
                InformUser.Warning(msg, title)
                Exit Sub
            End If

        End If


        If Not as_same_model And models_ok Then
            If selectionmode = enumarationSelectionMode.multi_selection Then
                ' Runs only when the selection dataset has an as_type_code column. different_types
                ' counts the reference code plus at most one mismatch. Example: 4, 4, 7 gives 1
                ' then 2, so the loop exits and the selection is refused.
                If ActiveSelection.UIMultiSelectionDataSet.Tables(0).Columns.Contains("as_type_code") Then
                    '1. Check if all assets selected are the same type
                    Dim different_types As Integer = 0
                    Dim code_sel As String = ""
                    For i As Integer = 0 To ActiveSelection.UIMultiSelectionDataSet.Tables(0).Rows.Count - 1
                        If code_sel = "" Then
                            code_sel = ActiveSelection.UIMultiSelectionDataSet.Tables(0).Rows(i).Item("as_type_code")
                            different_types += 1
                        Else
                            If Not ActiveSelection.UIMultiSelectionDataSet.Tables(0).Rows(i).Item("as_type_code") = code_sel Then
                                different_types += 1
                                Exit For
                            End If
                        End If
                    Next

                    If different_types > 1 Then
                        models_ok = False
                        selection_type = 0
                        msg = TranslateFormat("Assets of the different types are selected. Models cannot be assigned.{0}Do you wish to use the 'Asset Warning Assignment' to sort the assets selected?", Environment.NewLine)
                        title = Translate("Different Asset Types Selected")
                        Dim result As Integer = MessageBox.Show(msg, title, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                        If result = DialogResult.Yes Then
                            as_same_model = True
                        End If
                    End If

                End If
            End If
        End If


        If Not as_same_model And models_ok Then
            If selectionmode = enumarationSelectionMode.multi_selection Then
                '   2. Check if all assets selected have the same model
                Dim rows() As DataRow = DsList.Tables(0).Select("lc_model_created=1")
                title = Translate("Different Asset Types Selected")

                If rows.Length > 1 Then 'Only check for different user_display_name if was created from a LC model
                    Dim user_display As String = ""
                    Dim error_msg As Boolean = True
                    ' All rows of the summary are compared, not only the flagged ones. The first
                    ' non-empty name becomes the reference. error_msg stays True only when every
                    ' later name matches, so True here means the check passed.
                    For i As Integer = 0 To DsList.Tables(0).Rows.Count - 1
                        If user_display = "" Then
                            user_display = DsList.Tables(0).Rows(i).Item("user_display_name")
                        Else
                            If Not DsList.Tables(0).Rows(i).Item("user_display_name") = user_display Then
                                error_msg = False
                                models_ok = False
                                Exit For
                            End If
                        End If
                    Next

                    If Not error_msg Then
                        selection_type = 1
                        models_ok = False
                        msg = TranslateFormat("One or more assets selected were created from different models and cannot be assigned to another model.{0}Do you wish to use the 'Asset Warning Assignment' to sort the assets selected?", Environment.NewLine)
                        Dim result As Integer = MessageBox.Show(msg, title, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                        If result = DialogResult.Yes Then
                            as_same_model = True
                        End If
                    Else
                        ' Every compared row shared one display name, so the warning form opens in
                        ' consolidated view.
                        useConsolidatedView = True
                    End If

                ElseIf rows.Length = 1 Then
                    ' selection_type 1 marks a model-origin conflict, as opposed to 0 for a type
                    ' conflict.
                    selection_type = 1
                    models_ok = False
                    msg = TranslateFormat("One asset selected was created from a model and cannot be assigned to another model.{0}Do you wish to use the 'Asset Warning Assignment' to sort the assets selected?", Environment.NewLine)
                    Dim result As Integer = MessageBox.Show(msg, title, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If result = DialogResult.Yes Then
                        as_same_model = True
                    End If
                End If

            Else 'Single Selection
                ' Single selection reads row 0 of the asset list; an empty result throws on
                ' Rows(0).
                DsList = _refs.Pdo.getAssetsList(assetOrgSite, assetUuid)

                ' DBNull is tested first so the comparison with "1" only runs on a real value.
                If Not DsList.Tables(0).Rows(0).Item("lc_model_created") Is DBNull.Value Then
                    If DsList.Tables(0).Rows(0).Item("lc_model_created") = "1" Then
                        useConsolidatedView = True
                    End If
                End If


            End If
        End If

        ' Reached only after a Yes answer; DsList is the summary from the multi-selection branch
        ' and selection_type tells the view which conflict was found.
        If as_same_model Then
            Dim frm_consolidated As AssetInterface = AssetInterface.GetInstance
            frm_consolidated.ShowConsolidatedView(DsList, selection_type)

        Else
            ' models_ok is still True only when no conflict was found; after a No answer neither
            ' form opens.
            If models_ok Then
                Dim ModelWarning As New FormModelWarningSettings(_refs)
                Dim uSelectionDSet As DataSet = Nothing
                If selectionmode = enumarationSelectionMode.multi_selection Then
                    ' Multi-selection passes a copy of the selection dataset; single selection
                    ' passes Nothing and relies on the asset identifiers given to FormInitialize.
                    uSelectionDSet = ActiveSelection.UIMultiSelectionDataSet.Copy
                    ModelWarning.Text = ModelWarning.Text & " - Multiple Asset Selection"
                Else
                    ModelWarning.Text = ModelWarning.Text & " - " & assetName
                End If

                ModelWarning.setUiRef(_refs.UI)
                ModelWarning.setAssetInterface = AssetInterface.GetInstance
                ModelWarning.setpdoRef(_refs.Pdo)
                _refs.UI.addform(ModelWarning)
                ' The references, interface and data access are set and the form is registered
                ' with the UI before initialisation.
                ModelWarning.FormInitialize(assetOrgSite, assetUuid, asDbSite, asDbId, as_type, uSelectionDSet, useConsolidatedView)
                ModelWarning.Show()

            End If

        End If

    End Sub


    Private ReadOnly Property ActiveSelection() As ActiveSelection
        Get
            Return _refs.ActiveSelection
        End Get
    End Property
    ''' <summary>
    ''' Resolves to the active selection's agentrights, so rights follow the current selection held
    ''' in _refs.
    ''' </summary>
    Private ReadOnly Property AgentRights() As AgentRights
        Get
            Return Me.ActiveSelection.agentrights
        End Get
    End Property
    Private ReadOnly Property ActiveAsset() As Asset
        Get
            Return _refs.ActiveAsset
        End Get
    End Property
    ''' <summary>
    ''' True only when the UI reports FieldTesterLocal mode; every other mode gives False.
    ''' </summary>
    Private Function isFieldTesterLocal() As Boolean
        If _refs.UI.GetAppMode = AppMode.FieldTesterLocal Then
            Return True
        End If
        Return False
    End Function

End Class
End Namespace
