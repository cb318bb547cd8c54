' Fills the template combo box, builds one tab of measurement points for each section and
' technology pair, and assigns the chosen template to the asset. loadComboBoxTemplate keeps the
' list in _dsAATemplates and selects the first entry, which assignToTemplate later reads from
' ComboBoxTemplate.SelectedItem. loadMotorSelectionTabs reads _globalAADataSet and collects its
' non-empty point lists in _listViewPtrList. A successful assignment leaves the template's id in
' _returnID.
Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormTempWarningSettings

    ''' <summary>
    ''' Lists the user warning templates of the asset's type (the given list, or the data layer's
    ''' getUserAAByAsTypeList) and picks the first.
    ''' </summary>
    Private Sub loadComboBoxTemplate(Optional ByVal user_aa_list_dataset As DataSet = Nothing)
        ' A caller that passes a list skips the data-layer query.
        If user_aa_list_dataset Is Nothing Then user_aa_list_dataset = PdO.getUserAAByAsTypeList(_asDBSite, _asDBId, _asTypeCode)
        _dsAATemplates = user_aa_list_dataset
        ComboBoxTemplate.Items.Clear()
        ComboBoxTemplate.DisplayMember = "Text"
        ' Only the first table is read. The tmp_id column is optional, but the other four columns
        ' must exist or the row indexer throws.
        Dim table As DataTable = user_aa_list_dataset.Tables(0)
        For Each row As DataRow In table.Rows
            Dim item As New FormEditTempWarningSettings.UserTemplateList
            item.Text = row("tmp_name").ToString
            item.tmp_name = row("tmp_name").ToString
            item.user_g_aa_id = row("user_g_aa_id").ToString
            item.belmemex_asset_type = row("belmemex_as_type_id").ToString
            item.belmemex_as_type_id = row("belmemex_as_type_id").ToString
            If table.Columns.Contains("tmp_id") Then item.tmp_id = row("tmp_id").ToString
            ComboBoxTemplate.Items.Add(item)
        Next
        ' With no templates nothing is selected, so assignToTemplate finds no SelectedItem and
        ' warns.
        If ComboBoxTemplate.Items.Count > 0 Then ComboBoxTemplate.SelectedIndex = 0
    End Sub

    ''' <summary>One tab per section and technology of the template's measurement points, each with its point list.</summary>
    Private Sub loadMotorSelectionTabs()
        ' Old tabs and list references are cleared first, so reloading does not duplicate them.
        ' Without a dataset, the control stays empty.
        TabControlMotorSection.Controls.Clear()
        _listViewPtrList.Clear()
        If _globalAADataSet Is Nothing Then Exit Sub
        TabControlMotorSection.Visible = False
        Dim points As DataTable = _globalAADataSet.Tables("q_belmemex_aa_mlocs_grp_by_asset_type")
        Dim done As New HashSet(Of String)
        For Each row As DataRow In points.Rows
            ' The key joins the section id and technology class id, so section 2 with class 5
            ' gives "2|5". HashSet.Add returns False for a repeated key, so later rows of the same
            ' pair add no tab.
            Dim key As String = row("belmemex_as_sect_id").ToString & "|" & row("belmemex_tech_class_id").ToString
            If Not done.Add(key) Then Continue For
            ' Pairs that share a section but differ in technology get tabs with the same title.
            Dim title As String = If(points.Columns.Contains("belmemex_as_sect_name"), row("belmemex_as_sect_name").ToString, row("belmemex_as_sect_id").ToString)
            Dim page As New TabPage(MultiLang.Translate(title))
            Dim list As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True, .HeaderStyle = ColumnHeaderStyle.None, .MultiSelect = False}
            ' The single column's width is fixed once, from the tab control's width at build time
            ' minus 20.
            list.Columns.Add("", TabControlMotorSection.Width - 20)
            AddHandler list.Click, AddressOf listViewNew_Click
            addTestPointsToListView(list, row("belmemex_as_sect_id").ToString, row("belmemex_tech_class_id").ToString)
            ' Every tab is added, even an empty one, but only lists that hold points are kept for
            ' later use.
            If list.Items.Count > 0 Then _listViewPtrList.Add(list)
            page.Controls.Add(list)
            TabControlMotorSection.Controls.Add(page)
        Next
        TabControlMotorSection.Visible = True
    End Sub

    ''' <summary>
    ''' Assigns the chosen template to the asset: its warnings now follow the template (global reference
    ''' with the template's id), and the template's id is what the dialog gives back.
    ''' </summary>
    Private Sub assignToTemplate()
        Dim template As FormEditTempWarningSettings.UserTemplateList = ComboBoxTemplate.SelectedItem
        If template Is Nothing Then
            InformUser.Warning(MultiLang.Translate("Please select a template."), MultiLang.Translate("Assign User Template"))
            Exit Sub
        End If
        Try
            ' _returnID changes only when the data layer reports success. On False or an exception
            ' it keeps its previous value.
            If PdO.setAssetWarningReference(1, _assetOrgSite, _assetUUID, _asDBSite, _asDBId, _asTypeCode, template.user_g_aa_id, UI.activeSelection.site.site_code) Then
                _returnID = template.user_g_aa_id
            Else
                MessageBox.Show(MultiLang.Translate("The template could not be assigned."), MultiLang.Translate("Assign User Template"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "assignToTemplate")
            MessageBox.Show(MultiLang.Translate("The template could not be assigned."), MultiLang.Translate("Assign User Template"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
End Namespace
