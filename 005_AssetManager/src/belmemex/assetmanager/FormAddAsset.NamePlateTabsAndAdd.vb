Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormAddAsset

    ''' <summary>
    ''' Builds the nameplate tabs of the chosen asset type: its asset template and field definitions
    ''' from the data layer (getAssetTemplate), the identification and manufacturer tabs, and the
    ''' type's global warning limits the new asset starts from.
    ''' </summary>
    Private Sub initNPtabs()
        _dataDef = New DataSet
        _dsAssetTemplate = PdO.getAssetTemplate(_asDBSite, _asDBID, _asTypeCode, "", , , , _dataDef)
        initializeStaticTabs()
        initializeDynamicTabs()
        GetGlobalAATemp()
        _tabsInitialized = True
    End Sub

    ''' <summary>
    ''' The nameplate tabs of the asset type, one a group of the template (q_belmemex_groups) in its order,
    ''' each with the group's numeric and character fields (asset_num_tmp / asset_chr_tmp) in their order: a
    ''' box, an editable list (list style 0) or a fixed list (2), bound to the field's template row.
    ''' </summary>
    Private Sub initializeDynamicTabs()
        For Each group_row As DataRow In _dsAssetTemplate.Tables("q_belmemex_groups").Select("", "np_ordering_seq asc")
            Dim new_tab_page As New TabPage(group_row("group_name"))
            Dim y_location As Integer = 0
            For Each field_struct In setTabFieldDataOrder(CInt(group_row("group_id")), _dsAssetTemplate)
                y_location = y_location + 30
                AddNamePlateField(field_struct, new_tab_page, y_location)
            Next
            moveFieldDriveInputControls(group_row("group_id"), new_tab_page)
            TabControl1.Controls.Add(new_tab_page)
        Next
    End Sub

    Private Sub AddNamePlateField(field_struct As FieldsStructure, tab_page As TabPage, y_location As Integer)
        Dim new_label As New Label
        new_label.Location = New Point(10, y_location)
        new_label.Text = field_struct.name
        new_label.AutoSize = True
        new_label.Name = field_struct.ancTypeCode & "_label"
        tab_page.Controls.Add(new_label)

        Dim is_num As Boolean = (field_struct.dataBaseDataType = "num")
        Dim input As Control
        If field_struct.list_style = "0" Or field_struct.list_style = "2" Then
            Dim new_combobox As New ComboBox
            If field_struct.list_style = "2" Then new_combobox.DropDownStyle = ComboBoxStyle.DropDownList
            new_combobox = setupComboBox(CInt(field_struct.belmemex_np_ref_id), new_combobox, If(field_struct.list_style = "0", "combo", "dropdown"), field_struct.isRequired <> 0, field_struct.display_value, field_struct.dataBaseDataType)
            If field_struct.list_style = "2" Then
                If is_num Then AddHandler new_combobox.SelectedIndexChanged, AddressOf ComboBoxNum2_SelectedIndexChanged
                If Not is_num Then AddHandler new_combobox.SelectedIndexChanged, AddressOf ComboBoxChr2_SelectedIndexChanged
            ElseIf is_num Then
                AddHandler new_combobox.SelectedIndexChanged, AddressOf ComboBoxNum0_SelectedIndexChanged
                AddHandler new_combobox.KeyUp, AddressOf ComboBoxNum0_KeyUp
                AddHandler new_combobox.KeyPress, AddressOf ComboBoxNum0_KeyPress
                AddHandler new_combobox.LostFocus, AddressOf ComboBoxNum0_LostFocus
            Else
                AddHandler new_combobox.SelectedIndexChanged, AddressOf ComboBoxChr0_SelectedIndexChanged
                AddHandler new_combobox.KeyUp, AddressOf ComboBoxChr0_KeyUp
                AddHandler new_combobox.KeyPress, AddressOf ComboBoxChr0_KeyPress
                AddHandler new_combobox.LostFocus, AddressOf ComboBoxChr0_LostFocus
            End If
            input = new_combobox
        Else
            Dim new_textbox As New TextBox
            new_textbox.Text = field_struct.data_value
            If is_num Then
                AddHandler new_textbox.KeyPress, AddressOf TextBoxNumData_KeyPress
                AddHandler new_textbox.LostFocus, AddressOf TextBoxNumData_LostFocus
                AddHandler new_textbox.KeyUp, AddressOf TextBoxNumData_KeyUp
            Else
                AddHandler new_textbox.KeyPress, AddressOf TextBoxChrData_KeyPress
                AddHandler new_textbox.LostFocus, AddressOf TextBoxChrData_LostFocus
                AddHandler new_textbox.KeyUp, AddressOf TextBoxChrData_KeyUp
            End If
            input = new_textbox
        End If
        input.Location = New Point(200, y_location)
        input.Size = New Size(165, 16)
        input.Name = field_struct.ancTypeCode
        Dim tag As New NamePlateTag
        tag.row = field_struct.row
        tag.field = "data_value"
        tag.required = (field_struct.isRequired = 1)
        tag.upDateAble = field_struct.upDateAble
        input.Tag = tag
        If field_struct.isRequired = 1 Then input.BackColor = Color.Salmon
        If field_struct.isRequired = 2 Then input.BackColor = Color.LightCyan
        addControlsToDriveDependentComboBox(field_struct.isDriveDependent, field_struct.driveEnabledState, input, _belmemexAssetTypeHasDriveOption)
        tab_page.Controls.Add(input)

        Dim eu_label As New Label
        eu_label.Location = New Point(input.Right + 5, y_location)
        eu_label.AutoSize = True
        eu_label.Text = field_struct.euType
        eu_label.Name = field_struct.ancTypeCode & "_eu_label"
        tab_page.Controls.Add(eu_label)
    End Sub

    ''' <summary>
    ''' Opens the form as a copy of the selected asset: the asset's rows are kept in _dsCopyAsset, and
    ''' its class and type are chosen, which builds the tabs with the copied values.
    ''' </summary>
    Public Sub initCopy()
        formInitialize()
        Dim source As Global.belmemex.util.selection.Asset = ActiveAsset
        _dsCopyAsset = PdO.getAsset(source.asset_org_site, source.asset_UUID, source.as_db_site, source.as_db_id, source.as_type_code)
        _isCopy = True
        For class_index As Integer = 0 To cboAssetClass.Items.Count - 1
            cboAssetClass.SelectedIndex = class_index
            For type_index As Integer = 0 To cboAssetType.Items.Count - 1
                Dim item_type As AsType = cboAssetType.Items(type_index).tag
                If item_type.As_Type_Code = source.as_type_code AndAlso item_type.as_db_site = source.as_db_site AndAlso item_type.as_db_id = source.as_db_id Then
                    cboAssetType.SelectedIndex = type_index
                    AssignValueToTextBox("user_tag_ident", MultiLang.TranslateFormat("Copy of {0}", source.name))
                    Exit Sub
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Saves the new asset: the checks first (required fields, the folder still there, the PdMAEYE and
    ''' drive rules of the folder), then its warning limits, its place on the folder, its test setup
    ''' (probes, test locations, numeric setup) and its drive go with the asset to the data layer's
    ''' createAsset. The asset's history and, on a PdMAEYE folder, the controller's install task follow,
    ''' and the site navigator shows the new asset. False when a check refuses or the save fails.
    ''' </summary>
    Private Function AddAsset() As Boolean
        If _dsAssetTemplate Is Nothing OrElse _dsAssetTemplate.Tables("asset").Rows.Count = 0 Then
            InformUser.Warning(MultiLang.Translate("Please select an asset type."), MultiLang.Translate("Add Asset"))
            Return False
        End If
        If Not CheckRequired() Then Return False
        If Not CheckParentInDataBase(_segmentSite, _segmentUUID) Then Return False
        If Not checkForEAMRequirements() Then Return False
        If Not checkIfSegmentDriveIsCompatibleWithIntendedAssetType() Then Return False

        Cursor = Cursors.WaitCursor
        Try
            Dim asset_row As DataRow = _dsAssetTemplate.Tables("asset").Rows(0)
            asset_row("asset_org_site") = _segmentSite

            ' The warning limits go with the asset (createAsset saves the template's aa row under the new asset).
            SetDefaultAAFromGlobal(_dsAssetTemplate)
            _dsAssetTemplate.Tables("q_belmemex_aa_asset_tmp").Rows.Clear()
            _dsAssetTemplate.Tables("q_belmemex_aa_asset_tmp").Rows.Add(_assetAARow)
            FillOutAssetOnSegment()
            Dim tech_summary As DataSet = PdO.getBelmeMexTechSummaryByAssetTypeList(_asDBSite, _asDBID, _asTypeCode)
            FillOutTSProbes(tech_summary)
            FillOutTestLocations(tech_summary)
            FillOutTSNumData()
            setDriveOnAssetFields()

            Dim keys As New DataSet
            PdO.createAsset(_dsAssetTemplate, "", _segmentSite, keys)
            Dim new_asset_uuid As String = keys.Tables("keys").Rows(0)("value").ToString

            addToAssetSegmentHistory(new_asset_uuid)
            If UI.activeSelection.segment.hasEAMAttached Then addToEACTaskQueue(_segmentSite, new_asset_uuid)

            If clsFormRef.FormSiteNavigator IsNot Nothing Then
                clsFormRef.FormSiteNavigator.ReloadFolderAndDisplayAsset(_segmentSite, new_asset_uuid, _segmentSite, _segmentUUID)
            End If
            _dsAssetTemplate.AcceptChanges()
            Return True
        Catch ex As Exception
            DisplayError(ex, "AddAsset")
            MessageBox.Show(MultiLang.Translate("The asset could not be added."), MultiLang.Translate("Add Asset"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Finally
            Cursor = Cursors.Default
        End Try
    End Function

End Class
End Namespace
