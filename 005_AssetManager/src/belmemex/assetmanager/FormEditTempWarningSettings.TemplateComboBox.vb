Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormEditTempWarningSettings

    ''' <summary>Lists the user warning templates of the asset type chosen above (the data layer's getUserAAByAsTypeList) and picks the first,
    ''' the template init loads (mCurrentlySelectedValues; Nothing when the type has none).</summary>
    Private Sub loadComboBoxTemplate()
        Dim templates As DataSet = pdo.getUserAAByAsTypeList(mAsssetTypeListDataSet.as_db_site, mAsssetTypeListDataSet.as_db_id, mAsssetTypeListDataSet.as_type_code)
        ComboBoxTemplate.Items.Clear()
        ComboBoxTemplate.DisplayMember = "Text"
        Dim table As DataTable = templates.Tables(0)
        For Each row As DataRow In table.Rows
            Dim item As New UserTemplateList
            item.Text = row("tmp_name").ToString
            item.tmp_name = row("tmp_name").ToString
            item.user_g_aa_id = row("user_g_aa_id").ToString
            item.belmemex_asset_type = row("belmemex_as_type_id").ToString
            item.belmemex_as_type_id = row("belmemex_as_type_id").ToString
            item.as_db_site = mAsssetTypeListDataSet.as_db_site
            item.as_db_id = mAsssetTypeListDataSet.as_db_id
            item.as_type_code = mAsssetTypeListDataSet.as_type_code
            ComboBoxTemplate.Items.Add(item)
        Next
        If ComboBoxTemplate.Items.Count > 0 Then ComboBoxTemplate.SelectedIndex = 0
        mCurrentlySelectedValues = ComboBoxTemplate.SelectedItem
    End Sub

End Class
End Namespace
