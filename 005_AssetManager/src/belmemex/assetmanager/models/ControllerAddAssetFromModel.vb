' Drives the window that creates an asset from a model. It gathers the asset types, works out the
' target folder from the current tree selection, and hands both to the view together with the
' creating agent and the time. The constructor needs a non-null view, and FormInitialize must run
' first, because it sets the segment site, UUID and name that the name check and creation rely on.
' When the view reports a type change, that type's models are loaded once into a cached DataSet
' and sent back. CreateAssetFromModel passes the resolved segment to AssetFromModelCreator and, on
' success, asks the parent object to refresh its asset list.
Imports System.Windows.Forms
Imports System.Data
Imports System.Data.SqlClient
Imports belmemex.util

Namespace belmemex.assetmanager.models
Public Class ControllerAddAssetFromModel
    Inherits BelmemexController

    Public Sub setModelId(ByVal model_id As Integer)
        _assetCreationInfo.ModelId = model_id
    End Sub

    ''' <summary>
    ''' CInt throws on text that is not a number; both ids stay at the constructor's -1 until this
    ''' is called.
    ''' </summary>
    Public Sub setActive(ByVal class_id As String, ByVal type_id As String)
        _assetCreationInfo.BelmemexAssetClassId = CInt(class_id)
        _assetCreationInfo.BelmemexAssetTypeId = CInt(type_id)
    End Sub

    ''' <summary>
    ''' Held late-bound as Object; RefreshParentObject calls setAssetList on it at run time, so the
    ''' object passed needs that method.
    ''' </summary>
    Public Sub setParentObject(ByRef parent_object As Object)
        _parentObject = parent_object
    End Sub

    ''' <summary>
    ''' RetrieveLocationForNewAsset overwrites this whenever the selection is a segment, asset or
    ''' site.
    ''' </summary>
    Public Sub setSegmentSite(site_code As String)
        _segmentSite = site_code
    End Sub

    Sub New(ByRef reference_objects As ReferenceObjects, model_view As IAddAssetFromModelView)
        MyBase.New(reference_objects)
        If model_view Is Nothing Then
            Throw New NullReferenceException("View cannot be null")
        End If
        _view = model_view
        _assetCreationInfo.BelmemexAssetClassId = -1
        _assetCreationInfo.BelmemexAssetTypeId = -1
    End Sub

    Public Sub FormInitialize()
        Init()
    End Sub

    Private Sub Init()
        Try
            ' Get list of all available asset types
            PopulateAssetTypesList()

            'Retrieve the location of the new asset
            RetrieveLocationForNewAsset()

            With _assetCreationInfo
                ' Taken from the current selection's agent; DateCreated is stored in UTC, so
                ' DateInMimosaFormat works from a UTC value.
                .Agent = New GuiItem(UI.activeSelection.agent.agent_name, UI.activeselection.agent.agent_uuid)
                .DateCreated = Now.ToUniversalTime()
            End With

            InitToolBar()

            ' The view receives a copy of the structure, so later Location changes reach it only
            ' through UpdateAssetLocation.
            _view.FormInitialize(Me, _listOfAssetTypes, _assetCreationInfo)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub


    Private Sub InitToolBar()
        ' Outside the simplified UI the toolbar is left as it is.
        If UI.runningInSimplified Then
            Dim buttons As SimpleControlPanelButtonsState = New SimpleControlPanelButtonsState(True)

            With buttons
                .ComposeNote.SetValues(True, False)
                .GoBack.SetValues(True, True)
                .TestSelection.SetValues(False, False)
                .FaultZone.SetValues(True, False)
                .TestHistory.SetValues(True, False)
                .MessageCenter.SetValues(True, False)
            End With

            'Toggles all buttons
            UI.simplifiedmenucontroller.SetButtonEnabledState(buttons)
        End If
    End Sub

    Private Sub PopulateAssetTypesList()
        Dim data_set As DataSet
        data_set = PdO.getBelmeMexAssetTypesList()
        _listOfAssetTypes = New Generic.List(Of GuiItem)
        ' Requires an asset_type_list table; each row becomes one GuiItem, built from its name
        ' column and the row itself.
        For Each item As DataRow In data_set.Tables("asset_type_list").Rows()
            Dim gui_item As GuiItem
            gui_item = New GuiItem(item.Item("name"), item)
            _listOfAssetTypes.Add(gui_item)
        Next
    End Sub

    Private Sub PopulateModelTypesList(ByVal as_type_code As Int32)
        Dim list_of_asset_models As New Generic.List(Of GuiItem)

        ' The cached table can hold the models of several types; this keeps one type's models
        ' only, sorted by user_tag_ident ascending.
        Dim rows As DataRow() = _dsModelTable.Tables("q_belmemex_model_list").Select("as_type_code='" & as_type_code & "'", "user_tag_ident ASC")

        For Each row As DataRow In rows
            Dim model_gui_item As GuiItem = New GuiItem(row("user_tag_ident"), row)
            list_of_asset_models.Add(model_gui_item)
        Next

        _view.PopulateModelList(list_of_asset_models)
    End Sub

    ''' <summary>
    ''' Updates the location label.
    ''' </summary>
    Public Sub UpdateLocation()
        RetrieveLocationForNewAsset()
        _view.UpdateAssetLocation(_assetCreationInfo.Location)
    End Sub

    Private Sub RetrieveLocationForNewAsset()
        Try
            ' Select Case True runs the first branch whose test holds. For any other node type,
            ' and for the segment name on an asset, the fields keep their earlier values.
            Select Case True
                Case UI.activeselection.nodetype = "segment"
                    _segmentName = UI.ActiveSelection.segment.name
                    _segmentUUID = UI.ActiveSelection.segment.segment_uuid
                    _segmentSite = UI.ActiveSelection.segment.segment_site
                Case UI.activeselection.nodetype = "asset"
                    _segmentUUID = ActiveAsset.asset_segment_uuid
                    _segmentSite = ActiveAsset.asset_segmentsite
                ' The site's virtual segment is looked up, and its first type 'S' child becomes
                ' the target. If there is no such child, the UUID and name are unchanged. An empty
                ' virtual-segment result throws at Rows(0), and the Catch reports it.
                Case UI.activeselection.nodetype = "site"
                    Dim ds_site As DataSet
                    Dim ds As DataSet
                    Dim segment_uuid As String

                    _segmentSite = UI.ActiveSelection.site.site_code
                    ds_site = PdO.getSiteAssetAndSegment()
                    ds = PdO.getSiteVirtualSegment(_segmentSite)
                    segment_uuid = ds.Tables(0).Rows(0)("segment_uuid").ToString()

                    Dim rows As DataRow() = ds_site.Tables("as_and_sg_child").Select("type='S' and parent_uuid='" & segment_uuid & "'")

                    If rows.Length > 0 Then
                        _segmentName = rows(0)("user_tag_ident")
                        _segmentUUID = rows(0)("child_uuid")
                    End If
            End Select

            ' The simplified UI builds the path with a different General helper that also receives
            ' the new-folder fields.
            If UI.RunningInSimplified Then
                _assetCreationInfo.Location = General.GetDisplayNewAssetsSegmentPath(PdO, _segmentSite, _segmentUUID, _segmentName, _newAssetSegmentUUID, _is_new_folder_needed, 200)
            Else
                _assetCreationInfo.Location = General.GetDisplayPathIncludingSegment(PdO, _segmentSite, _segmentUUID, _segmentName)
            End If

        Catch ex As Exception
            Debug.DisplayError(ex, MultiLang.Translate("Error updating location"))
        End Try
    End Sub

    ''' <summary>
    ''' The type's models are loaded first so that PopulateModelTypesList has rows to filter;
    ''' as_type_code is converted to Int32 on the way in.
    ''' </summary>
    Public Sub AssetTypeSelectionChanged(ByVal selected_item_row As DataRow)
        UpdateModelTableForAssetType(selected_item_row("as_type_code"))
        PopulateModelTypesList(selected_item_row("as_type_code"))
    End Sub


    Private Sub UpdateModelTableForAssetType(ByVal as_type_code As Int32)
        ' The first call fetches the table outright. Later calls merge in a type's models only
        ' when none of that type are cached, so returning to a type does not query again.
        If _dsModelTable Is Nothing Then
            _dsModelTable = PdO.getModelListByAsType(as_type_code)
        Else
            If (_dsModelTable.Tables.Count = 0) OrElse (_dsModelTable.Tables("q_belmemex_model_list").Select("as_type_code='" & as_type_code & "'").Length = 0) Then
                ' asset model not already loaded into the _dsModelTable - load it
                _dsModelTable.Merge(PdO.getModelListByAsType(as_type_code))
            End If
        End If
    End Sub

    Public Function CreateAssetFromModel(asset_from_model_properties As AssetFromModelCreatorParams) As Boolean
        ' Throws, rather than returning False, when the selection has no site code.
        If References.UI.activeSelection.site.site_code Is Nothing Then
            Throw (New Exception(MultiLang.Translate("Please go back to the Asset Manager and Select a Tree"), New NullReferenceException))
        Else
            Dim asset_from_model_creator As AssetFromModelCreator = New AssetFromModelCreator(References)
            ' The target is the segment resolved at initialization or by the last UpdateLocation,
            ' not anything carried in the params.
            If asset_from_model_creator.CreateNewAssetFromModel(asset_from_model_properties, _segmentSite, _segmentUUID, _segmentName) Then
                'Refresh Asset List (continue condition creation)
                RefreshParentObject()
                Return True
            Else
                Return False
            End If


        End If
    End Function

    Public Sub DisplayModelInformation(ByVal asset_from_model_properties As AssetFromModelCreatorParams)
        ' Replaces the shared form reference with a new model manager on each call; only the full
        ' UI registers it in the open-forms list.
        clsFormRef.FormModelManager = New FormManageModels(References)
        If UI.runningInSimplified = False Then
            UI.openFormData.addForm(clsFormRef.FormModelManager.GetHashCode, MultiLang.Translate("Model Settings"), clsFormRef.FormModelManager)
        End If
        clsFormRef.FormModelManager.setUiRef(UI)
        clsFormRef.FormModelManager.setpdoRef(PdO)
        clsFormRef.FormModelManager.set_external_model_id = asset_from_model_properties.model_id
        clsFormRef.FormModelManager.formInitialize(True, True)
        clsFormRef.FormModelManager.Show(False)
    End Sub

    Private Sub RefreshParentObject()
        Try
            ' Errors from the late-bound call are displayed, not thrown, so a failed refresh still
            ' lets CreateAssetFromModel return True.
            If _parentObject IsNot Nothing Then
                _parentObject.setAssetList()
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub


    Public Sub DisplayView()
        _view.Show()
    End Sub

    Public ReadOnly Property View As IAddAssetFromModelView
        Get
            Return _view
        End Get

    End Property

#Region "Private Fields"

    Private _view As IAddAssetFromModelView
    Private _assetCreationInfo As AssetCreationInformation

    ''' <summary>
    ''' Read here only when building the simplified-UI location.
    ''' </summary>
    Private _is_new_folder_needed As Boolean = False
    Private _newAssetSegmentUUID As String = ""

    Private _segmentSite As String
    Private _segmentName As String
    Private _segmentUUID As String

    'Passed in from the caller form, and cast as ManageModelForm
    Private _parentObject As Object

    ''' <summary>
    ''' Grows by merging as types are chosen and is never cleared, so loaded models stay cached for
    ''' the controller's lifetime.
    ''' </summary>
    Private _dsModelTable As DataSet = Nothing
    Private _listOfAssetTypes As Generic.List(Of GuiItem)

#End Region
    ''' <summary>True when an asset of that name is already on the folder; warning_message then tells the user.</summary>
    Public Function DoesAssetNameExist(ByVal asset_name As String, ByRef warning_message As String) As Boolean
        ' The match trims both names and ignores case, scanning every table that has a
        ' user_tag_ident column. Any error is displayed and the result is False, as though the
        ' name were free.
        warning_message = ""
        Try
            Dim assets As DataSet = References.Pdo.getAssetsOnSegmentList(_segmentSite, _segmentUUID)
            For Each table As DataTable In assets.Tables
                If Not table.Columns.Contains("user_tag_ident") Then Continue For
                For Each row As DataRow In table.Rows
                    If String.Equals(row("user_tag_ident").ToString.Trim, asset_name.Trim, StringComparison.OrdinalIgnoreCase) Then
                        warning_message = MultiLang.TranslateFormat("An asset named {0} already exists in this folder.{1}Do you want to keep this name?", asset_name, Environment.NewLine)
                        Return True
                    End If
                Next
            Next
        Catch ex As Exception
            Debug.DisplayError(ex, "DoesAssetNameExist")
        End Try
        Return False
    End Function

End Class
End Namespace
