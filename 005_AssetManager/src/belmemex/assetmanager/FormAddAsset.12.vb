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
        GetGlobalAATemp()
        _tabsInitialized = True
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
