Imports AssetManager.belmemex.assetmanager.belmemex.assetmanager.utils
Imports belmemex.assetmanager.interfaces.src
Imports belmemex.util

Namespace belmemex.assetmanager.models

    ''' <summary>
    ''' Wraps one of two forms, picked by the simplified UI flag, and forwards the form's actions to
    ''' the controller. The form also calls back into this view through FormInitialize.
    ''' </summary>
    Public Class AddAssetFromModelView
        Implements IAddAssetFromModelView

#Region "Declarations"
        Dim _controller As ControllerAddAssetFromModel
        Dim _assetCreationInfo As AssetCreationInformation

        Dim _form As IAddAssetFromModelForm

        Dim _refs As ReferenceObjects

        Dim _userAssignedAssetName As String = ""


#End Region


#Region "Public Methods"

        ''' <summary>
        ''' _refs must be set before either form is built, because both constructors take it.
        ''' </summary>
        Public Sub New(ref_objects As ReferenceObjects, Optional asset_name As String = Nothing)
            _refs = ref_objects
            If CBool(_refs.UI.RunningInSimplified) Then
                ' Only the simplified form receives asset_name; the full form gets no name at
                ' construction.
                _form = New FormAddAssetFromModelSimplified(_refs, asset_name)
            Else
                _form = New FormAddAssetFromModel(_refs)
            End If

            _userAssignedAssetName = asset_name

            ' Runs last, so the form sees a view whose _form and name fields are already set.
            _form.FormInitialize(Me)
        End Sub

        ''' <summary>
        ''' Initializes the dialog with the given information.
        ''' </summary>
        ''' <param name="model_controller"></param>
        ''' <param name="asset_types_list"></param>
        ''' <param name="asset_creation_info"></param>
        Public Sub FormInitialize(ByRef model_controller As ControllerAddAssetFromModel, asset_types_list As List(Of GuiItem), asset_creation_info As AssetCreationInformation) Implements IAddAssetFromModelView.FormInitialize
            Try
                _controller = model_controller
                _assetCreationInfo = asset_creation_info

                PopulateAssetTypeComboBox(asset_types_list)
                SetSelectedInformation()
            Catch ex As Exception
                ' A failure here is reported, but the dialog stays usable with whatever got
                ' populated before the error.
                Debug.DisplayError(ex, "")
                MessageBox.Show(MultiLang.Translate("An error occurred!") & ex.Message, MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

#End Region

#Region "Public Methods"

        ''' <summary>
        ''' Populates the asset type combo box with the specified asset type information
        ''' </summary>
        ''' <param name="asset_types_list"></param>
        Private Sub PopulateAssetTypeComboBox(asset_types_list As List(Of GuiItem))
            _form.AssetTypesComboBox.Items.Clear()
            For Each at In asset_types_list
                _form.AssetTypesComboBox.Items.Add(at)
            Next
        End Sub

        ''' <summary>
        ''' Sets the model type asset type and created cause comboboxes to the current model values
        ''' </summary>
        Public Sub SetSelectedInformation()
            ' -1 marks an unset id. Asset type and model are only preselected when both class and
            ' type ids are set, so a model id alone selects nothing. The plain And evaluates both
            ' sides.
            If Not _assetCreationInfo.BelmemexAssetClassId = -1 And Not _assetCreationInfo.BelmemexAssetTypeId = -1 Then

                'select the asset type for this asset
                For Each item As GuiItem In _form.AssetTypesComboBox.Items
                    ' Tag is a DataRow read by column name. Both class and type id must match, and
                    ' the first match wins. With no match, the combo box keeps its current
                    ' selection.
                    If item.Tag("belmemex_as_class_id") = _assetCreationInfo.BelmemexAssetClassId And item.Tag("belmemex_as_type_id") = _assetCreationInfo.BelmemexAssetTypeId Then
                        _form.AssetTypesComboBox.SelectedItem = item
                        Exit For
                    End If
                Next

                'select the model type for this asset
                If Not _assetCreationInfo.ModelId = -1 Then
                    ' Searches only the models already in the combo box; if the list is empty or
                    ' has no match, no model is selected.
                    For Each item As GuiItem In _form.ModelTypesComboBox.Items
                        If item.Tag("model_id") = _assetCreationInfo.ModelId Then
                            _form.ModelTypesComboBox.SelectedItem = item
                            Exit For
                        End If
                    Next
                End If
            End If

            'set the asset name and location
            If Not _assetCreationInfo.Name Is Nothing Then _form.AssetNameTextbox.Text = _assetCreationInfo.Name
            ' A null name or location leaves the textbox text as it was.
            If Not _assetCreationInfo.Location Is Nothing Then _form.AssetLocationTextbox.Text = _assetCreationInfo.Location

            'set the displays for modified and created information
            _form.DateCreatedTextbox.Text = _assetCreationInfo.DateInDisplayFormat()
            _form.CreatedByUserTextbox.Text = _assetCreationInfo.Agent.Text
        End Sub

        ''' <summary>Tells the controller to handle an asset type selection change</summary>
        Public Sub AssetTypeChanged()
            Try
                ' Expects a selected item; with none, reading Tag throws and the catch below
                ' reports it.
                Dim asset_type_selected_item As GuiItem = _form.AssetTypesComboBox.SelectedItem
                _controller.AssetTypeSelectionChanged(asset_type_selected_item.Tag)
            Catch ex As Exception
                Debug.DisplayError(ex, "")
                MessageBox.Show(MultiLang.Translate("An error occurred when selecting the specified asset type.") & Environment.NewLine & ex.Message, MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ''' <summary>Tells the controller to handle a model type selection change</summary>
        Public Sub ModelTypeChanged()

            Try
                ' The nameplate view is only enabled while a model is selected.
                If Not _form.ModelTypesComboBox.SelectedItem Is Nothing Then
                    _form.EnableViewModelNameplate()
                Else
                    _form.DisableViewModelNameplate()
                End If
            Catch ex As Exception
                Debug.DisplayError(ex, "")
                MessageBox.Show(MultiLang.Translate("An error occurred when selecting the specified model type.") & Environment.NewLine & ex.Message, MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ''' <summary>Tells the controller to handle a model list population</summary>
        Public Sub PopulateModelList(ByVal model_list As List(Of GuiItem)) Implements IAddAssetFromModelView.PopulateModelList

            ' Clearing and disabling before refilling keeps a model from the previous asset type
            ' from staying selected or viewable.
            _form.ModelTypesComboBox.Items.Clear()
            _form.DisableViewModelNameplate()

            ' An empty list only warns; the combo box stays empty and the nameplate view stays
            ' disabled.
            If model_list.Count = 0 Then
                MessageBox.Show(MultiLang.TranslateFormat("There are no models for this asset type.{0}Please create one in model manager or choose another asset type.", Environment.NewLine), MultiLang.Translate("No Models"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                For Each md In model_list
                    _form.ModelTypesComboBox.Items.Add(md)
                Next
            End If

        End Sub

        ''' <summary>Starts the process of verifying all selected data and creating the asset</summary>
        Public Sub CreateAsset()
            'make sure an asset type is selected
            If _form.AssetTypesComboBox.SelectedItem Is Nothing Then
                MessageBox.Show(MultiLang.Translate("You must select an asset type."), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            ElseIf _form.ModelTypesComboBox.SelectedItem Is Nothing Then
                'make sure a model is selected
                MessageBox.Show(MultiLang.Translate("You must select a model."), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            ElseIf String.IsNullOrEmpty(_form.AssetNameTextbox.Text) Then
                'make sure a valid name was inputted
                MessageBox.Show(MultiLang.Translate("You must give the asset a valid name."), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            ElseIf String.IsNullOrEmpty(_form.AssetLocationTextbox.Text) Then
                'make sure an location was selected
                MessageBox.Show(MultiLang.Translate("Please select a folder to save the asset to"), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else

                ' Checks run in order and only the first failure is shown. The Tag values are
                ' passed on as DataRows, and the name is passed as typed, not trimmed.
                CreateAsset(_form.AssetTypesComboBox.SelectedItem.tag, _form.ModelTypesComboBox.SelectedItem.tag, _form.AssetNameTextbox.Text)
            End If
        End Sub

        ''' <summary>
        ''' Begins the asset creation process by verifying correct information
        ''' </summary>
        ''' <param name="asset_type_selected_item_datarow"></param>
        ''' <param name="model_type_selected_item_datarow"></param>
        ''' <param name="asset_name"></param>
        Public Sub CreateAsset(asset_type_selected_item_datarow As DataRow, model_type_selected_item_datarow As DataRow, asset_name As String)
            Try
                'validate selections
                If checkSelections(asset_type_selected_item_datarow, model_type_selected_item_datarow, asset_name) Then
                    'create asset parameters
                    Dim params As AssetFromModelCreatorParams = CreateParamsForModel(model_type_selected_item_datarow, asset_name)

                    'call the controller to create the asset
                    Dim creation_success = _controller.CreateAssetFromModel(params)

                    ' On a false result the form stays open and nothing more is shown here.
                    If creation_success Then
                        MessageBox.Show(MultiLang.Translate("Asset created successfully!"), MultiLang.Translate("Asset Created"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        _form.Close()
                    End If

                End If
            Catch ex As Exception
                Debug.DisplayError(ex, "")
                ' Any exception from validation, parameter building or creation ends here, showing
                ' the raw message.
                MessageBox.Show(ex.Message, MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End Sub

        ''' <summary>
        ''' Creates the parameters class for creating an asset from a model
        ''' </summary>
        ''' <param name="models_selected_item_datarow">Populated datarow from the model to create the asset from</param>
        ''' <param name="asset_name">User input asset name</param>
        ''' <returns></returns>
        Private Function CreateParamsForModel(models_selected_item_datarow As DataRow, asset_name As String) As AssetFromModelCreatorParams
            With models_selected_item_datarow
                ' Every value comes from the model row, including the asset site, id and type
                ' code; the asset-type row is not read. A model row missing any of these columns
                ' throws.
                Return New AssetFromModelCreatorParams With {.model_id = models_selected_item_datarow.Item("model_id"),
                                                             .model_db_id = models_selected_item_datarow.Item("model_db_id"),
                                                             .model_db_site = models_selected_item_datarow.Item("model_db_site"),
                                                             .as_db_site = models_selected_item_datarow.Item("as_db_site"),
                                                             .as_db_id = models_selected_item_datarow.Item("as_db_id"),
                                                             .as_type_code = models_selected_item_datarow.Item("as_type_code"),
                                                             .asset_name = asset_name}
            End With
        End Function

        ''' <summary>Checks to see if the selected items that will be used are valid</summary>
        Private Function checkSelections(asset_type_selected_data_row As DataRow, models_selected_item_datarow As DataRow, asset_name As String) As Boolean
            ' Returns False when a row is missing, when the user declines a duplicate name, or on
            ' any exception.
            Dim bln_all_checks_passed = True
            Dim warningMessage As String = ""
            Try
                If asset_type_selected_data_row Is Nothing Then
                    'make sure that an asset type has been selected
                    bln_all_checks_passed = False
                    MessageBox.Show(MultiLang.Translate("Please select an asset type and model to create the asset from"), MultiLang.Translate("Setup Error"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ElseIf models_selected_item_datarow Is Nothing Then
                    'make sure that a model has been selected
                    bln_all_checks_passed = False
                    MessageBox.Show(MultiLang.Translate("Please select a model to create the asset from"), MultiLang.Translate("Setup Error"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Else
                    'make sure an asset with this name doesn't already exist
                    If _controller.DoesAssetNameExist(asset_name, warningMessage) Then
                        ' Answering Yes keeps the duplicate name; only No stops creation.
                        Dim result = MessageBox.Show(warningMessage, MultiLang.Translate("Duplicate Name"), MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
                        If result = DialogResult.No Then
                            bln_all_checks_passed = False
                        End If
                    End If
                End If
            Catch ex As Exception
                Debug.DisplayError(ex, "")
                ' Errors here are logged but not shown, so creation just does not happen.
                bln_all_checks_passed = False
            End Try
            Return bln_all_checks_passed
        End Function

        ''' <summary>Begins the process of viewing a selected models information</summary>
        Public Sub DisplayModelInformation()
            'make sure a model is selected
            If Not _form.ModelTypesComboBox.SelectedItem Is Nothing Then
                ' The name is not checked here and may be empty.
                Dim params As AssetFromModelCreatorParams = CreateParamsForModel(_form.ModelTypesComboBox.SelectedItem.tag, _form.AssetNameTextbox.Text)
                _controller.DisplayModelInformation(params)
            Else
                MessageBox.Show(MultiLang.Translate("You must first select an model to view it's information"), MultiLang.Translate("No Model Selection"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End Sub

        Public Sub Show() Implements IAddAssetFromModelView.Show
            _form.Show()
        End Sub

        Public Sub UpdateAssetLocation(asset_location As String) Implements IAddAssetFromModelView.UpdateAssetLocation
            ' Overwrites any location the user or SetSelectedInformation put in the textbox.
            _form.AssetLocationTextbox.Text = asset_location
        End Sub

        Public Sub BringToForeground() Implements IAddAssetFromModelView.BringToForeground
            _form.BringToForeground()
        End Sub


#End Region

    End Class

End Namespace
