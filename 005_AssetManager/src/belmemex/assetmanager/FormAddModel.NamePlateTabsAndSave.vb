Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormAddModel

    ''' <summary>
    ''' Sets the window up: the site the model is made for (the active site), the test locations and the
    ''' class list; a class and type given by setActive are chosen, which builds the tabs.
    ''' </summary>
    Public Sub formInitialize()
        Try
            _charting = UI.getComponentRef("Charting")
            _tabsInitialized = False
            _inAssetClassChange = False
            _inAssetTypeChange = False
            _segmentSite = UI.activeSelection.site.site_code
            _pdmatestLocationItems = PdO.getTestLocationItemsList
            initCboAssetClass()
            If _belmemexASClassID >= 0 Then
                For i = 0 To cboModelClass.Items.Count - 1
                    If CStr(cboModelClass.Items(i).Tag) = _belmemexASClassID.ToString Then
                        cboModelClass.SelectedIndex = i
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("Error Initializing Add Model Form"), MultiLang.Translate("Add Model"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>The nameplate tabs of the chosen asset type: its model template and field definitions (getModelTemplate), the static and nameplate tabs and the global warning limits.</summary>
    Private Sub initNPtabs()
        _dataDefDS = New DataSet
        _dsModelTemplate = PdO.getModelTemplate(_assetDBSite, _assetDBID, _assetTypeCode, "", , , , _dataDefDS)
        initializeStaticTabs()
        initializeDynamicTabs()
        _dsGlobalAA = PdO.getGlobalAATemplate(_assetType)
        _tabsInitialized = True
    End Sub

    ''' <summary>
    ''' The nameplate tabs of the model's type, one a group of the template (q_belmemex_groups) in its order, each
    ''' with the group's numeric and character fields (model_num_tmp / model_chr_tmp) in the order setTabFieldDataOrder
    ''' gives them: a box, an editable list (list style 0) or a fixed list (2), bound to the field's template row.
    ''' </summary>
    Private Sub initializeDynamicTabs()
        For Each group_row As DataRow In _dsModelTemplate.Tables("q_belmemex_groups").Select("", "np_ordering_seq asc")
            Dim group_id As Integer = CInt(group_row("group_id"))
            Dim last_seq As Integer = 0
            For Each table_name In {"model_num_tmp", "model_chr_tmp"}
                For Each field_row As DataRow In _dsModelTemplate.Tables(table_name).Select("group_id='" & group_id & "'")
                    last_seq = Math.Max(last_seq, CInt(field_row("ordering_seq")))
                Next
            Next
            Dim organized_fields(last_seq) As FieldsStructure
            Dim new_tab_page As New TabPage(group_row("group_name"))
            Dim y_location As Integer = 0
            For Each field_struct In setTabFieldDataOrder(group_id, _dsModelTemplate, organized_fields)
                If field_struct Is Nothing Then Continue For
                y_location += 30
                AddNamePlateField(field_struct, new_tab_page, y_location)
            Next
            TabControl1.Controls.Add(new_tab_page)
        Next
    End Sub

    Private Sub AddNamePlateField(field_struct As FieldsStructure, tab_page As TabPage, y_location As Integer)
        tab_page.Controls.Add(New Label With {.Location = New Point(10, y_location), .Text = field_struct.name, .AutoSize = True})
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
            Dim new_textbox As New TextBox With {.Text = field_struct.data_value}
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
        Dim tag As New NamePlateTag
        tag.row = field_struct.row
        tag.field = "data_value"
        tag.required = (field_struct.isRequired = 1)
        tag.updateable = field_struct.upDateAble
        input.Tag = tag
        If field_struct.isRequired = 1 Then input.BackColor = Color.Salmon
        tab_page.Controls.Add(input)
        tab_page.Controls.Add(New Label With {.Location = New Point(input.Right + 5, y_location), .AutoSize = True, .Text = field_struct.euType})
    End Sub

    ''' <summary>
    ''' Saves the new model: the checks first (required fields, a duplicate name confirmed), then its test
    ''' setup (probes, test locations, numeric setup) and its warning limits go with it to the data layer's
    ''' createModel. The model manager's tree is reloaded. False when a check refuses or the save fails.
    ''' </summary>
    Private Function AddModel() As Boolean
        If _dsModelTemplate Is Nothing OrElse _dsModelTemplate.Tables("model").Rows.Count = 0 Then
            InformUser.Warning(MultiLang.Translate("Please select a model type."), MultiLang.Translate("Add Model"))
            Return False
        End If
        If Not CheckRequired() Then Return False
        If doesSameModelNameExist() Then Return False
        Cursor = Cursors.WaitCursor
        Try
            Dim tech_summary As DataSet = PdO.getBelmeMexTechSummaryByAssetTypeList(_assetDBSite, _assetDBID, _assetTypeCode)
            FillOutTSProbes(tech_summary)
            FillOutTestLocations(tech_summary)
            FillOutTSNumData()
            SetDefaultAAFromGlobal(_dsModelTemplate)
            Dim keys As New DataSet
            PdO.createModel(_dsModelTemplate, _modelAA, _segmentSite, keys)
            _dsModelTemplate.AcceptChanges()
            If _parentRef IsNot Nothing Then _parentRef.loadTreeAssetTypes()
            Return True
        Catch ex As Exception
            Debug.DisplayError(ex, "AddModel")
            MessageBox.Show(MultiLang.Translate("The model could not be added."), MultiLang.Translate("Add Model"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Finally
            Cursor = Cursors.Default
        End Try
    End Function

End Class
End Namespace
