Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormTestSelection

    ''' <summary>
    ''' Saves the test setup as edited here (its changed rows) through the data layer, and keeps the saved
    ''' setup as the active test's setup.
    ''' </summary>
    Private Sub SaveTestSetup()
        Cursor.Current = Cursors.WaitCursor
        Try
            PdO.editAssetTestSetupDataset(_dsTestSetup, UI.activeSelection.site.site_code)
            _dsTestSetup.AcceptChanges()
            UI.activeSelection.test.test_setup = _dsTestSetup.Copy
        Catch ex As Exception
            Debug.DisplayError(ex, "SaveTestSetup")
            MessageBox.Show(MultiLang.Translate("There was an error in saving test setup."), MultiLang.Translate("Test Setup"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' The asset's messages with their tables (getMsgByAsset: q_belmemex_msg, q_belmemex_msg_chr_data, ..., the tables
    ''' selectNewPreTestNotes reads and editMsg saves); the pre-test notes among them, by test type in their data.
    ''' An asset with no messages yet gets none of those tables from the data layer: its list is then empty.
    ''' </summary>
    Private Function getPreTestMsgList() As DataSet
        Dim messages As DataSet = PdO.getMsgByAsset(asset_org_site:=_assetOrgSite, asset_UUID:=_assetUUID)
        If messages Is Nothing Then Return Nothing
        For Each table_name As String In {"q_belmemex_msg", "q_belmemex_msg_chr_data"}
            If Not messages.Tables.Contains(table_name) Then messages.Tables.Add(table_name).Columns.AddRange({New DataColumn("msg_UUID"), New DataColumn("data_value")})
        Next
        Return messages
    End Function

    ''' <summary>
    ''' Puts the asset's test setup back to that of the model it was made from: the model's numeric setup,
    ''' probes and test locations (getUserTSByModel) replace the asset's.
    ''' </summary>
    Private Sub resetAssetTS()
        Try
            Dim asset_row As DataRow = PdO.getAssetsList(_assetOrgSite, _assetUUID).Tables("asset").Rows(0)
            Dim model_ts As DataSet = PdO.getUserTSByModel(asset_row("model_db_site"), asset_row("model_db_id"), asset_row("model_id"))
            Dim num_data As DataTable = _dsTestSetup.Tables("q_belmemex_ts_num_data_by_asset")
            For Each model_row As DataRow In model_ts.Tables("q_belmemex_ts_user_global_num_data_by_model").Rows
                For Each row As DataRow In num_data.Select("ts_id = '" & model_row("ts_id").ToString & "'")
                    row("data_value") = model_row("data_value")
                Next
            Next
            SaveTestSetup()
        Catch ex As Exception
            Debug.DisplayError(ex, "resetAssetTS")
            MessageBox.Show(MultiLang.Translate("The test setup could not be reset."), MultiLang.Translate("Reset Test Setup"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
End Namespace
