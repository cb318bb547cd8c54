' Loads the nameplate panel, rebuilds the measurement-point tabs from the global template in
' _globalDS, and assigns the chosen model's limits to the asset or the multi-selection. Each part
' reads the form's asset fields, _globalDS, _multiSelectDS and modelCB.
Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormModelWarningSettings

    ''' <summary>The asset's nameplate (its asset summary) beside the limits.</summary>
    Private Sub loadStatusListView()
        ' Clearing first makes a repeated call replace the panel rather than add another one.
        PanelNP.Controls.Clear()
        Dim summary As DataSet = PdO.getBelmeMexAssetSummaryList(_assetOrgSite, _assetUUID)
        Dim panel As Panel = Spreads.CreateNamePlatePanel(UI, summary, False, True, False, , True)
        PanelNP.Controls.Add(panel)
        panel.Dock = DockStyle.Fill
    End Sub

    ''' <summary>One tab per section and technology of the model's measurement points (the global template), each with its point list.</summary>
    Private Sub loadMotorSelectionTabs()
        TabControlMotorSection.Controls.Clear()
        ' Emptied together with the tabs so each rebuild starts from an empty list.
        _listViewPtrList.Clear()
        If _globalDS Is Nothing Then Exit Sub
        ' Hidden while the pages are rebuilt and shown again once the loop ends.
        TabControlMotorSection.Visible = False
        Dim points As DataTable = _globalDS.Tables("q_belmemex_aa_mlocs_grp_by_asset_type")
        Dim done As New HashSet(Of String)
        For Each row As DataRow In points.Rows
            Dim key As String = row("belmemex_as_sect_id").ToString & "|" & row("belmemex_tech_class_id").ToString
            ' Rows sharing a section and technology key, such as "3|7", make only one tab. The
            ' same section with another technology gets its own tab with the same title.
            If Not done.Add(key) Then Continue For
            ' Without a name column, the section id serves as the tab title.
            Dim title As String = If(points.Columns.Contains("belmemex_as_sect_name"), row("belmemex_as_sect_name").ToString, row("belmemex_as_sect_id").ToString)
            Dim page As New TabPage(MultiLang.Translate(title))
            loadTabPage(page, row("belmemex_as_sect_id").ToString, row("belmemex_tech_class_id").ToString)
            TabControlMotorSection.Controls.Add(page)
        Next
        TabControlMotorSection.Visible = True
    End Sub

    ''' <summary>
    ''' Makes the asset (or each asset of the multi-selection) follow the chosen model's warning limits:
    ''' global reference with the model's template id.
    ''' </summary>
    Private Sub setAssetReferenceToModel()
        Dim model As UserModelList = TryCast(modelCB.SelectedItem, UserModelList)
        If model Is Nothing Then
            InformUser.Warning(MultiLang.Translate("Please select a model."), MultiLang.Translate("Model Warning Settings"))
            Exit Sub
        End If
        Try
            Dim ok As Boolean = True
            If _multiSelectDS IsNot Nothing AndAlso _multiSelectDS.Tables.Count > 0 AndAlso _multiSelectDS.Tables(0).Rows.Count > 0 Then
                For Each row As DataRow In _multiSelectDS.Tables(0).Rows
                    ' And, not AndAlso, so every selected asset is still tried after a failure; ok
                    ' ends False if any call fails.
                    ok = ok And PdO.setAssetWarningReference(1, row("asset_org_site").ToString, row("asset_UUID").ToString, row("as_db_site").ToString, row("as_db_id").ToString, row("as_type_code").ToString, model.lc_aa_tmp_id, UI.activeSelection.site.site_code)
                Next
            Else
                ' The single-asset path is used only when the multi-selection is missing or has no
                ' rows.
                ok = PdO.setAssetWarningReference(1, _assetOrgSite, _assetUUID, _assetDBSite, _assetDBID, _assetTypeCode, model.lc_aa_tmp_id, UI.activeSelection.site.site_code)
            End If
            If Not ok Then MessageBox.Show(MultiLang.Translate("The model's warning settings could not be assigned."), MultiLang.Translate("Model Warning Settings"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            Debug.DisplayError(ex, "setAssetReferenceToModel")
            MessageBox.Show(MultiLang.Translate("The model's warning settings could not be assigned."), MultiLang.Translate("Model Warning Settings"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
End Namespace
