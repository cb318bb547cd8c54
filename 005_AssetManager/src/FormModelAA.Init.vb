Imports belmemex.util

''' <summary>The warning settings of a model (the limits assets made from it start with).</summary>
Partial Public Class FormModelAA

    ''' <summary>
    ''' Loads the model's warning limits (getModelAA; the empty asset limits when the model has none),
    ''' the global template of its asset type and the sections of the asset type, builds the section
    ''' tabs and sets whether the limits can be edited (the agent's right and is_editable).
    ''' </summary>
    Public Sub init(Optional ByVal mode As Integer = 0, Optional ByVal is_editable As Boolean = True)
        Cursor.Current = Cursors.WaitCursor
        _inMinMaxCheck = False
        _dataSetUpdated = False
        _isEditable = is_editable
        Try
            Dim request As DataSet = BelmemexDataset.GetMultiAssetDataset()
            request.Tables("MultiAssetDataset").Columns("asset_org_site").ColumnName = "model_db_site"
            request.Tables("MultiAssetDataset").Columns("asset_id").ColumnName = "model_id"
            Dim row As DataRow = request.Tables("MultiAssetDataset").NewRow()
            row("model_db_site") = _modelDBSite
            row("model_id") = _modelID
            request.Tables("MultiAssetDataset").Rows.Add(row)

            modelAADS = PdO.getModelAA(request)
            originalDS = General.GetInnerDataSet(modelAADS, "data_value")
            If originalDS Is Nothing OrElse (originalDS.Tables("Asset_AA_Mlocs") Is Nothing AndAlso originalDS.Tables("user_aa_mlocs") Is Nothing) Then
                originalDS = BelmemexDataset.GetAssetInnerAADataset()
            End If
            compareDS = originalDS.Copy
            originalDS.AcceptChanges()

            Dim as_type_id As String = ""
            If modelAADS IsNot Nothing AndAlso modelAADS.Tables.Count > 0 AndAlso modelAADS.Tables(0).Rows.Count > 0 AndAlso modelAADS.Tables(0).Columns.Contains("belmemex_as_type_id") Then
                as_type_id = modelAADS.Tables(0).Rows(0)("belmemex_as_type_id").ToString
            End If
            globalDS = PdO.getGlobalAATemplate(as_type_id)
            dsSectionByAsset = PdO.getBelmeMexSectionsByAsTypeList(_assetDBSite, _assetDBID, _assetTypeCode)
            loadMotorSelectionTabs(RemoveDuplicateSections(dsSectionByAsset), dsSectionByAsset)

            checkRights()
            disableUserInput(Not (_AARight AndAlso _isEditable))
        Catch ex As Exception
            Debug.DisplayError(ex, "FormModelAA.init")
            MessageBox.Show(MultiLang.Translate("The model's warning settings could not be loaded."), MultiLang.Translate("Warning Settings"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        Cursor.Current = Cursors.Default
    End Sub

End Class
