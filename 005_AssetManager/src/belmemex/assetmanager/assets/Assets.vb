' Routes asset commands (copy, add, add from model, delete, move, merge, summary, health level,
' nameplate) to their windows, and records a picked asset as the shared active selection. Most
' commands first look in clsFormRef, a shared registry of open windows, and bring an existing
' window forward instead of opening a second one. Open folder remove or move windows block copy,
' add and move. Selection and the asset being acted on come from the ReferenceObjects given to the
' constructor, read afresh on each access. When opening a window throws, its registry slot is
' cleared so a later call can build a new one.
Option Explicit On

Imports belmemex.util.selection
Imports belmemex.util

Namespace belmemex.assetmanager.assets
Public Class Assets

    ''' <summary>
    ''' Source of Pdo, UI, ActiveSelection and ActiveAsset for every command here.
    ''' </summary>
    Private _refs As ReferenceObjects

    Public Sub New(ByRef reference_objects As ReferenceObjects)
        _refs = reference_objects
    End Sub

    ''' <summary>
    ''' Copy reuses the add window, so an open add or copy window is brought forward before the
    ''' selection is even checked; after that, an asset node must be selected and no folder remove
    ''' or move window may be open.
    ''' </summary>
    Public Sub Copy()
        If clsFormRef.FormAddAsset IsNot Nothing Then
            clsFormRef.FormAddAsset.BringToFront()
            Exit Sub
        End If

        If ActiveSelection.NodeType <> "asset" Then
            InformUser.NoAssetSelected(MultiLang.Translate("Copy Asset"), "You must first select an asset!")
            Exit Sub
        End If

        If clsFormRef.FormRemoveSegment IsNot Nothing Then
            InformUser.Warning(MultiLang.Translate("Please Finish Removing Folders."), MultiLang.Translate("Copy Asset"))
            Exit Sub
        End If

        If clsFormRef.FormMoveSegment IsNot Nothing Then
            InformUser.Warning(MultiLang.Translate("Please Finish Moving Folders."), MultiLang.Translate("Copy Asset"))
            Exit Sub
        End If

        Try
            ' No name is passed, and the form is prepared by initCopy instead of formInitialize as
            ' Add does.
            Dim myForm = New FormAddAsset(_refs, Nothing)
            ' The slot is filled before initCopy and Show, so if either throws the catch must
            ' clear it, or later Copy or Add calls would try to bring a dead form forward.
            clsFormRef.FormAddAsset = myForm
            myForm.initCopy()

            myForm.Show(False)
        Catch ex As Exception
            ' The error is dropped without a message here, while Add reports it.
            clsFormRef.FormAddAsset = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Opens the add-asset window at the selected site, folder or asset's folder, with the name given
    ''' (the simplified search hands on what the user typed). An open add window is brought forward;
    ''' open folder remove or move windows block adding, as they block copying.
    ''' </summary>
    Public Sub Add(Optional ByVal asset_name As String = Nothing)
        If clsFormRef.FormAddAsset IsNot Nothing Then
            clsFormRef.FormAddAsset.BringToFront()
            Exit Sub
        End If
        If clsFormRef.FormRemoveSegment IsNot Nothing Then
            InformUser.Warning(MultiLang.Translate("Please Finish Removing Folders."), MultiLang.Translate("Add Asset"))
            Exit Sub
        End If
        If clsFormRef.FormMoveSegment IsNot Nothing Then
            InformUser.Warning(MultiLang.Translate("Please Finish Moving Folders."), MultiLang.Translate("Add Asset"))
            Exit Sub
        End If

        ' Unlike Copy, no asset selection is required, and a failure is shown through
        ' Debug.DisplayError after the slot is cleared.
        Try
            Dim myForm = New FormAddAsset(_refs, asset_name)
            clsFormRef.FormAddAsset = myForm
            myForm.formInitialize()
            myForm.Show(False)
        Catch ex As Exception
            clsFormRef.FormAddAsset = Nothing
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>Opens the add-asset-from-model window for the selected site or folder.</summary>
    Public Sub AddFromModel()
        If clsFormRef.FormAddAssetFromModel IsNot Nothing Then
            clsFormRef.FormAddAssetFromModel.BringToFront()
            Exit Sub
        End If
        Try
            Dim controller As New models.ControllerAddAssetFromModel(_refs, New models.AddAssetFromModelView(_refs, Nothing))
            ' The selected site's code is handed to the controller before FormInitialize; if no
            ' site is selected the resulting exception lands in the catch and is displayed.
            controller.setSegmentSite(ActiveSelection.site.site_code)
            controller.FormInitialize()
            controller.DisplayView()
        Catch ex As Exception
            clsFormRef.FormAddAssetFromModel = Nothing
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Public Sub Delete()
        ' Rights are checked against the active asset's segment site before anything else, so a
        ' user lacking them gets this warning even when no asset is selected.
        Dim bHasRights As Boolean = ActiveSelection.agentrights.checkRights(15, ActiveAsset.asset_segmentsite)
        If Not bHasRights Then
            InformUser.Warning(MultiLang.Translate("You do not have the rights to remove an asset from this site"), MultiLang.Translate("Insufficient Rights"))
            Exit Sub
        End If

        If Not clsFormRef.FormRemoveAsset Is Nothing Then
            clsFormRef.FormRemoveAsset.BringToFront()
            Exit Sub
        End If

        If Not ActiveSelection.NodeType = "asset" Then
            InformUser.NoAssetSelected(MultiLang.Translate("Remove Asset"), "You must first select an asset!")
            Exit Sub
        End If

        Try

            ' A count of 0 for the active asset's org site and UUID is treated as the asset being
            ' gone, and no window opens.
            If _refs.Pdo.getAssetCount(ActiveAsset.asset_org_site, ActiveAsset.asset_UUID) = 0 Then
                InformUser.Warning(MultiLang.Translate("This Asset has been deleted"), MultiLang.Translate("Deleted Asset"))
                Exit Sub

            End If

            Dim myForm = New FormRemoveAsset(_refs)
            clsFormRef.FormRemoveAsset = myForm
            ' Besides the clsFormRef slot, the form is also registered with the UI.
            _refs.UI.addform(myForm)
            myForm.formInitialize()
            myForm.Show(False)

        Catch ex As Exception
            clsFormRef.FormRemoveAsset = Nothing
        End Try

    End Sub

    Public Sub Move()
        If Not clsFormRef.FormMoveAsset Is Nothing Then
            clsFormRef.FormMoveAsset.BringToFront()
            Exit Sub
        End If

        If ActiveSelection.NodeType <> "asset" Then
            InformUser.NoAssetSelected(MultiLang.Translate("Move Asset"), "You must first select an asset!")
            Exit Sub
        End If

        ' Unlike Copy and Add, the blocking folder window is brought forward as well as warned
        ' about.
        If clsFormRef.FormRemoveSegment IsNot Nothing Then
            clsFormRef.FormRemoveSegment.BringToFront()
            InformUser.Warning(MultiLang.Translate("Please Finish Removing Folders."), MultiLang.Translate("Move Asset"))
            Exit Sub
        End If

        If clsFormRef.FormMoveSegment IsNot Nothing Then
            clsFormRef.FormMoveSegment.BringToFront()
            InformUser.Warning(MultiLang.Translate("Please Finish Moving Folders."), MultiLang.Translate("Move Asset"))
            Exit Sub
        End If

        Try
            ' Here the slot is filled only after init and Show succeed, so during setup the
            ' registry still reads Nothing.
            Dim myForm As FormMoveAsset = New FormMoveAsset(_refs)

            _refs.UI.addform(myForm)
            myForm.init()
            myForm.Show(False)
            clsFormRef.FormMoveAsset = myForm
        Catch ex As Exception
            clsFormRef.FormMoveAsset = Nothing
        End Try
    End Sub

    Public Sub Merge()

        ' The selection is checked before the open-window check, so with no asset selected an open
        ' merge window is not brought forward.
        If ActiveSelection.NodeType <> "asset" Then
            InformUser.NoAssetSelected(MultiLang.Translate("Copy Asset"), MultiLang.Translate("You must first select an asset to merge with!"))
            Exit Sub
        End If

        If clsFormRef.FormMergeAssets IsNot Nothing Then
            clsFormRef.FormMergeAssets.BringToFront()
            Exit Sub
        End If

        Dim myform As FormMergeAssets = New FormMergeAssets(_refs)

        Try
            clsFormRef.FormMergeAssets = myform
            ' UI and PdO are set on the form before formInitialize runs.
            myform.UI = _refs.UI
            myform.PdO = _refs.Pdo
            _refs.UI.addform(myform)
            myform.formInitialize()
            myform.Show(False)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            clsFormRef.FormMergeAssets = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' is_showing decides whether the summary window is shown or only loaded; is_loading skips the
    ''' same-asset check so the window reloads even for the asset it already shows.
    ''' </summary>
    Public Sub Summary(ByVal is_showing As Boolean, Optional ByVal is_loading As Boolean = False)

        ' Values are taken from the active asset once, so every check and form field below uses
        ' the same snapshot.
        Dim asset_org_site As String = ActiveAsset.asset_org_site
        Dim asset_uuid As String = ActiveAsset.asset_UUID
        Dim asset_name As String = ActiveAsset.name
        Dim asset_type_id As String = ActiveAsset.belmemex_as_type_id

        Dim segment_uuid As String = ActiveAsset.asset_segment_uuid
        Dim asset_segmentsite As String = ActiveAsset.asset_segmentsite

        ' All three being Nothing means no single asset is active: in multi-select mode that is
        ' reported as the cause, otherwise the asset is treated as deleted.
        If (asset_uuid Is Nothing) And (segment_uuid Is Nothing) And (asset_segmentsite Is Nothing) Then
            If ActiveSelection.isMultiSelectMode Then
                InformUser.Warning(MultiLang.Translate("Please select only ONE asset."), MultiLang.Translate("Asset Summary"))
            Else
                InformUser.Warning(MultiLang.Translate("This Asset has been deleted"), MultiLang.Translate("Deleted Asset"))
            End If
            Exit Sub
        End If

        Try

            ' When the store no longer has the asset, an open site navigator reloads the folder
            ' that held it, without the flag passed as False.
            If _refs.Pdo.getAssetCount(asset_org_site, asset_uuid) = 0 Then
                InformUser.Warning(MultiLang.Translate("This asset has been deleted"), MultiLang.Translate("Asset Summary"))

                If clsFormRef.FormSiteNavigator IsNot Nothing Then
                    InformUser.Warning(MultiLang.Translate("Refreshing Site Folder"), MultiLang.Translate("Refreshing Site"))
                    clsFormRef.FormSiteNavigator.ReloadFolder(asset_segmentsite, segment_uuid, False)
                End If
                Exit Sub
            End If
        Catch ex As Exception
            InformUser.Warning(MultiLang.Translate("Could not gather information on the asset"), MultiLang.Translate("Asset Summary"))
            Exit Sub
        End Try

        Dim db_site As String = _refs.ActiveAsset.as_db_site
        Dim db_id As String = _refs.ActiveAsset.as_db_id
        Dim type_code As String = _refs.ActiveAsset.as_type_code

        ' do not load the same information
        If Not is_loading Then
            ' If the summary already holds the same org site and UUID, nothing is reloaded; for
            ' example, selecting asset A twice leaves the window as it was, unless is_loading is
            ' True.
            If clsFormRef.AssetSummary IsNot Nothing AndAlso (clsFormRef.AssetSummary.asset_org_site = asset_org_site And clsFormRef.AssetSummary.asset_UUID = asset_uuid) Then
                Exit Sub
            End If
        End If

        If ActiveSelection.isMultiSelectMode Then
            InformUser.Warning(MultiLang.Translate("Please Select only ONE Asset."), MultiLang.Translate("Asset Selection"))
            Exit Sub
        End If

        If ActiveSelection.NodeType <> "asset" Then
            InformUser.NoAssetSelected(MultiLang.Translate("Asset Summary"), "You must first select an asset!")
            Exit Sub
        End If

        ' One summary form is reused across assets; only its fields are overwritten and its labels
        ' reloaded.
        If clsFormRef.AssetSummary Is Nothing Then
            clsFormRef.AssetSummary = New FormAssetSummary(_refs)
        End If

        With clsFormRef.AssetSummary
            .asset_org_site = asset_org_site
            .asset_UUID = asset_uuid
            .user_as_tag = _refs.ActiveAsset.lc_user_as_tag

            .asset_name = asset_name
            .asset_type_id = asset_type_id

            .as_db_site = db_site
            .as_db_id = db_id
            .as_type_code = type_code
            .Text = MultiLang.TranslateFormat("Asset Summary          Asset Name: {0}", asset_name)
            .loadLabels()
        End With

        _refs.UI.addform(clsFormRef.AssetSummary)
        If is_showing Then clsFormRef.AssetSummary.Show(False)

        ' When isPassed is False after loading, the form is disposed and the slot cleared, so the
        ' next call builds a new one.
        If Not clsFormRef.AssetSummary.isPassed Then
            clsFormRef.AssetSummary.Dispose()
            clsFormRef.AssetSummary = Nothing
        End If
    End Sub

    Public Sub HealthLevel()
        Try
            ' The window opens only when the user holds right 9 with an empty site and the UI runs
            ' in simplified mode; otherwise nothing happens and no message is shown. And evaluates
            ' both sides.
            If ActiveSelection.agentrights.checkRights(9, "") And _refs.UI.RunningInSimplified Then
                Dim frmHealthLevelChangeForm = New FormChangeHealthLevel(_refs)
                frmHealthLevelChangeForm.Show(True)
            End If
        Catch ex As Exception
            InformUser.ProgramError(MultiLang.Translate("An error occurred while showing the Health Level selection.") + System.Environment.NewLine + ex.Message, MultiLang.Translate("Error"))
        End Try
    End Sub

    ''' <summary>
    ''' Takes no single-instance check: each call builds a new window and overwrites
    ''' clsFormRef.NamePlate.
    ''' </summary>
    Public Sub NamePlate(ByVal asset_org_site As String, ByVal as_db_site As String, ByVal as_db_id As String, ByVal as_type_code As String, ByVal asset_uuid As String)
        Dim frm_np_child = New FormNamePlateChild(_refs)
        frm_np_child.setAssetInterface = Global.AssetManager.belmemex.assetmanager.AssetInterface.GetInstance()
        frm_np_child.setUiRef(_refs.UI)
        frm_np_child.setpdoRef(_refs.Pdo)
        frm_np_child.constructTab(asset_org_site, as_db_site, as_db_id, as_type_code, asset_uuid)
        _refs.UI.addform(frm_np_child)
        clsFormRef.NamePlate = frm_np_child
        ' The form is also listed in openFormData, keyed by its hash code under the "Nameplate"
        ' label.
        _refs.UI.openFormData.addForm(CInt(clsFormRef.NamePlate.GetHashCode()), "Nameplate", clsFormRef.NamePlate)

        ' When isPassed is False after constructTab, the form is disposed instead of shown.
        If Not frm_np_child.isPassed Then
            frm_np_child.Dispose()
        Else
            Try
                frm_np_child.Show(True)
            Catch ex As NullReferenceException
                Debug.DisplayError(ex, "")
                InformUser.Warning(MultiLang.TranslateFormat("There was no NodeTree Tag Data Available for this component.{0}Check the DataBase Asset Data.", Environment.NewLine),
                                   MultiLang.Translate("NodeTree Tag Data"))
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Makes the given asset the single active selection: loads its asset list, builds the
    ''' selection's asset object, copies its color code and health level into the test history,
    ''' points the historian at it, then optionally notifies the UI.
    ''' </summary>
    Public Sub UpdateActiveSelections(ByVal asset_org_site As String, ByVal asset_uuid As String, Optional ByVal issue_selection_notification As Boolean = True, Optional update_from_form As tree_form_type = tree_form_type.none, Optional ByVal asset_full_path As String = "")
        ActiveSelection.setSingleSelectMode()
        ActiveSelection.assetsList = _refs.Pdo.getAssetsList(asset_org_site, asset_uuid)
        ' Built from the list loaded on the previous line, so the two steps must stay in this
        ' order.
        ActiveSelection.asset = General.generateActiveSelectionAssetObject(_refs.Pdo, asset_uuid, ActiveSelection.assetsList, asset_full_path)
        ActiveSelection.testHistory.lc_color_code = ActiveSelection.asset.lc_color_code
        ActiveSelection.testHistory.lc_health_level_id = ActiveSelection.asset.lc_health_level_id
        ActiveSelection.NodeType = "asset"
        ' The asset the Historian chart opens on (FormHistorian reads the historian selection).
        ActiveSelection.historian.AssetSelected = True
        ActiveSelection.historian.AssetUUID = asset_uuid
        ActiveSelection.historian.AssetName = ActiveSelection.asset.user_tag_ident

        ' Callers pass False to update the selection silently; update_from_form is passed on to
        ' the UI and defaults to none.
        If issue_selection_notification Then
            _refs.UI.AssetSelectionNotification(True, update_from_form)
        End If


    End Sub

    ''' <summary>
    ''' Reads _refs on every access, so if _refs is given a new selection object, these commands use
    ''' it.
    ''' </summary>
    Private ReadOnly Property ActiveSelection As ActiveSelection
        Get
            Return _refs.ActiveSelection
        End Get
    End Property

    Private ReadOnly Property ActiveAsset As Asset
        Get
            Return _refs.ActiveAsset
        End Get
    End Property

End Class
End Namespace
