' Fills the test-type list for a chosen section and runs the advanced asset search.
' loadComboBoxTestType stores the section id in a field that DoAdvancedSearch later sends to the
' data layer, so a section must be chosen first for that criterion to count. The other criteria
' are read from the controls into a fresh search template, whose dsAssetData table gets one row
' (field, value, operator) per filled criterion. The result opens in a new results window, which
' replaces any open one.
Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormAdvancedSearch

    ''' <summary>Lists the test types of the chosen section (the data layer's getBelmeMexTestTypesBySectionList), each item carrying its row.</summary>
    Private Sub loadComboBoxTestType(ByVal section_datarow As DataRow)
        ' Kept in a field so that DoAdvancedSearch sends it as the section criterion.
        _belmemex_as_sect_idsearch = section_datarow("belmemex_as_sect_id").ToString
        ComboBoxTestType.Items.Clear()
        ComboBoxTestType.DisplayMember = "Text"
        ' The ComboBox objects only hold a display text and a row. The blank first entry, with no
        ' row, lets the user pick no test type.
        ComboBoxTestType.Items.Add(New ComboBox With {.Text = "", .Tag = Nothing})
        Dim test_types As DataSet = PdO.getBelmeMexTestTypesBySectionList(_belmemex_as_sect_idsearch)
        For Each row As DataRow In test_types.Tables(0).Rows
            ComboBoxTestType.Items.Add(New ComboBox With {.Text = MultiLang.Translate(row("test_name").ToString), .Tag = row})
        Next
    End Sub

    ''' <summary>
    ''' Runs the search on what the user filled in: nameplate and test-data criteria from the panels,
    ''' the checked health levels, criticality, serial, model and manufacturer, the test date, match all
    ''' or any, this site only; the data layer's getAssetListByAdvancedSearch gives the matching assets,
    ''' shown in the results window with the criteria.
    ''' </summary>
    Private Sub DoAdvancedSearch()
        _dsSearchTemplate = PdO.getAdvancedAssetSearchTemplate()
        Dim empty_values_found As Boolean = False
        GetDynamicPanelData(pnl_NP_NC, _dsSearchTemplate, empty_values_found)
        GetDynamicPanelData(pnlNumData1, _dsSearchTemplate, empty_values_found)
        GetDynamicPanelData(pnlNumData2, _dsSearchTemplate, empty_values_found)
        ' If any of the three panels reports an empty value, the search stops before anything is
        ' sent to the data layer.
        If empty_values_found Then Exit Sub
        GetAssetHealth(_dsSearchTemplate)

        Dim asset_data As DataTable = _dsSearchTemplate.Tables("dsAssetData")
        ' The operators are joined in a fixed order. Less and Equal checked give "<=", and Greater
        ' and Equal give ">=". With none checked the string is empty and no criticality row is
        ' added, even when a value is typed.
        Dim criticality_constraint As String = If(cbCritLess.Checked, "<", "") & If(cbCritGreater.Checked, ">", "") & If(cbCritEqual.Checked, "=", "")
        If criticality_constraint <> "" AndAlso txtCriticality.Text.Trim <> "" Then asset_data.Rows.Add("lc_criticality", txtCriticality.Text.Trim, criticality_constraint)
        If txtSerialNumber.Text.Trim <> "" Then asset_data.Rows.Add("serial_number", txtSerialNumber.Text.Trim, "=")
        If txtModelNumber.Text.Trim <> "" Then asset_data.Rows.Add("model_number", txtModelNumber.Text.Trim, "=")
        If _lc_manu_idsearch <> "" Then asset_data.Rows.Add("lc_manu_id", _lc_manu_idsearch, "=")
        If _belmemex_as_type_idsearch <> "" Then asset_data.Rows.Add("belmemex_as_type_id", _belmemex_as_type_idsearch, "=")

        _gmt_eventsearch = ""
        _datesearchtypesearch = 0
        ' With the date box unchecked, the event date stays empty and the date search type stays
        ' 0. When it is checked, the type is 2 if Not Tested is chosen and 1 otherwise.
        If useDateCB.Checked Then
            _gmt_eventsearch = General.convertTestDateTimeStandardFormat(dtpTestDate.Value.ToUniversalTime)
            _datesearchtypesearch = If(RadioButtonNotTested.Checked, 2, 1)
        End If
        _match_allsearch = rbMatchAllTestData.Checked
        _search_allsearch = Not searchSiteOnlyCB.Checked

        Dim error_string As String = "-1"
        Dim result As DataSet = PdO.getAssetListByAdvancedSearch(_belmemex_as_sect_idsearch, _test_type_idsearch, _gmt_eventsearch, _datesearchtypesearch,
                                                                 _match_allsearch, _search_allsearch, _dsSearchTemplate, _site_code_val, False, "", error_string)
        ' A result without the q_belmemex_motor_search table counts as a failed search.
        If result Is Nothing OrElse Not result.Tables.Contains("q_belmemex_motor_search") Then
            InformUser.Warning(MultiLang.Translate("The search could not be run."), MultiLang.Translate("Advanced Search"))
            Exit Sub
        End If

        If clsFormRef.FormAdvancedSearchResults IsNot Nothing AndAlso Not clsFormRef.FormAdvancedSearchResults.IsDisposed Then clsFormRef.FormAdvancedSearchResults.Close()
        ' The new window is registered in clsFormRef first so the next search can close it. Its
        ' result set and criteria text are set before forminitialize, which runs before Show.
        Dim results_form As New FormAdvancedSearchResults(References)
        clsFormRef.FormAdvancedSearchResults = results_form
        results_form.dsSearchResult = result
        results_form.setTextBoxSearchCriteriaString = fillSearchCriteria()
        results_form.forminitialize()
        results_form.Show()
        results_form.BringToFront()
    End Sub

End Class
End Namespace
