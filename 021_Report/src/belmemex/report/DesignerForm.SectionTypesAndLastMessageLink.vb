Namespace belmemex.report
    Partial Public Class DesignerForm

        ''' <summary>
        ''' The section lists of the insert combos: the sections of the asset's type (section_by_asset_type) and
        ''' the distinct sections the asset has tests in ("Table1", by ref_belmemex_as_sect_id); and the test types of
        ''' every section (q_belmemex_test_type_by_asset_section), which the test combo and the pages read.
        ''' </summary>
        Private Sub buildComboSectionTypes()
            _dsDistinctSectionTypeIDs = Nothing
            If _uiRef Is Nothing OrElse _pdo Is Nothing Then Exit Sub
            _dsTestTypes = _pdo.getBelmeMexTestTypesBySectionList("")
            If Not CBool(_uiRef.activeselection.isSingleSelectMode) Then Exit Sub
            Dim asset As Object = _uiRef.activeselection.asset
            _dsSectionTypes = _pdo.getBelmeMexSectionsByAsTypeList(asset.as_db_site, asset.as_db_id, asset.as_type_code)
            If Not General.isValidDatatable(_dsSectionTypes, "section_by_asset_type") Then Exit Sub
            Dim sections As DataTable = _dsSectionTypes.Tables("section_by_asset_type")
            Dim with_tests As DataTable = sections.Clone()
            with_tests.TableName = "Table1"
            For Each row As DataRow In sections.Rows
                If General.isValidDatatable(_dsTestEventsByAssetList, "q_belmemex_test_event_by_asset") AndAlso
                   _dsTestEventsByAssetList.Tables("q_belmemex_test_event_by_asset").Select("belmemex_as_sect_id = '" & row("belmemex_as_sect_id").ToString & "'").Length = 0 Then Continue For
                with_tests.ImportRow(row)
            Next
            _dsDistinctSectionTypeIDs = New DataSet()
            _dsDistinctSectionTypeIDs.Tables.Add(with_tests)
        End Sub

        ''' <summary>Puts the asset's last message into the selected text box of the template.</summary>
        Private Sub LinkLabelInsertLastMessage_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles LinkLabelInsertLastMessage.LinkClicked
            Dim assetUUID As String = ""
            Dim siteID As String = ""
            If ValidateAndGetSingleAssetSelection(True, siteID, assetUUID) Then
                If siteID = "" And assetUUID = "" And Not _reportDetails.isSingleMotor And _uiRef.activeselection.isSingleSelectMode Then
                    _currentSelection.UpdateCurrentSelectionType(_uiRef, _pdo)
                    siteID = _currentSelection.s_assetOrgSite
                    assetUUID = _currentSelection.s_assetUUID
                End If
                Dim prtRef As New methodInterfaceObjects.BelmemexRefType
                prtRef.SiteID = siteID
                prtRef.AssetUUID = assetUUID
                prtRef.ObjectType = "message"
                prtRef.ObjectID = "-1"
                CurrentDesigner.LoadData(_selectedARCPicture, _selectedARCRtf, prtRef)
                _lastSelectedARCKeyObject = prtRef
                UpdateDesigner(_selectedARCShape)
                CurrentDesigner.SaveOnClose = True
            End If
        End Sub
    End Class
End Namespace
