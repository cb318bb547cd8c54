Namespace belmemex.assetmanager.simplified
    Public Class ComponentRightsChecker

        ''' <summary>
        ''' Deletes the tech summary rows for the component named in the lockout table. The table is
        ''' left unchanged when the lockout table is missing.
        ''' </summary>
        Public Shared Sub RemoveLockoutComponent(ByRef tech_summary_dataset As DataSet, ByRef ui_ref As Object)
            If ui_ref.activeSelection.AppSecurity.Tables.Contains("lockout_ComponentName") Then
                Dim dataRowsToDelete() As DataRow = ui_ref.activeSelection.AppSecurity.Tables("lockout_ComponentName").Select()
                If dataRowsToDelete.Length > 0 Then
                    ' Only the componentname of the first lockout row is used. It is joined
                    ' unquoted into the filter, so it must be a numeric class id for the
                    ' expression to parse.
                    dataRowsToDelete = tech_summary_dataset.Tables("q_belmemex_tech_summary_by_asset_id").Select("belmemex_tech_class_id = " & dataRowsToDelete(0)("componentname"))
                    For Each row As DataRow In dataRowsToDelete
                        row.Delete()
                    Next
                End If
                ' AcceptChanges removes the rows marked Deleted, so later readers of the dataset
                ' no longer see them.
                tech_summary_dataset.AcceptChanges()
            End If
        End Sub

        ''' <summary>
        ''' Each tech type's component applies its own lockout check to the setup dataset. Tech
        ''' types with no component are skipped.
        ''' </summary>
        Public Shared Sub CheckTestSetupLockout(ByRef tech_summary_dataset As DataSet, ByRef test_setup_dataset As DataSet, ByRef ui_ref As Object)
            Dim tech_summary_attrib As belmemexTechSummaryAttribs
            Dim loadTechTypeArray As ArrayList = ComponentRightsChecker.LoadTechTypeArray(tech_summary_dataset)
            For i As Integer = 0 To loadTechTypeArray.Count - 1
                tech_summary_attrib = CType(loadTechTypeArray.Item(i), belmemexTechSummaryAttribs)
                Dim component = ui_ref.getComponentRef(tech_summary_attrib.belmemex_tech_class_id)
                If Not IsNothing(component) Then
                    component.methodInterface("checkTestSetupLockout", test_setup_dataset)
                End If
            Next
        End Sub

        Public Shared Function LoadTechTypeArray(ByRef tech_summary_dataset As DataSet) As ArrayList
            Dim analysis_tech As New QueryTestTech()
            Return analysis_tech.get_belmemex_tech_Groups(tech_summary_dataset)
        End Function

        ' If the site nominal voltage is 4160 (data_value for as_nc_id=9 greater than 1000), set ts_nc_id=8 data_value to 2, ts_nc_id=21 data_value to 100 and ts_nc_id=12 to zero.
        ' Otherwise (for a nominal voltage of 480V) set ts_nc_id=8 data_value to 1, ts_nc_id=21 data_value to 1, ts_nc_id=12 data_value to zero.
        ' Once the test setup data has been modified then save it and refresh the asset test setup dataset
        Public Shared Sub CheckTestupData(ByRef test_setup_dataset As DataSet, ByRef asset_summary_dataset As DataSet, asset_org_site As String, asset_uuid As String, ByRef ref_objects As ReferenceObjects)
            ' Defaults are rewritten only when some ts_nc_id 8 row has no value (0 is phase to
            ' ground). With no such rows, nothing changes and nothing is saved.
            Dim rows As DataRow() = test_setup_dataset.Tables(0).Select("ts_nc_id = 8")
            Dim checkData As Boolean = True
            For Each row As DataRow In rows
                If IsDBNull(row("data_value")) Then
                    checkData = False
                End If
            Next

            If checkData = False Then
                Dim asSetupRows As DataRow() = asset_summary_dataset.Tables(0).Select("belmemex_as_nc_type_id = 9")
                Dim ts_nc_id_8_data_value As Integer
                Dim ts_nc_id_21_data_value As Integer
                Dim ts_nc_id_12_data_value As Integer
                ' Needs at least one belmemex_as_nc_type_id 9 row. Only the first row decides which
                ' set of values is written.
                If asSetupRows(0)("data_value") > 1000 Then
                    ts_nc_id_8_data_value = 2
                    ts_nc_id_21_data_value = 100
                    ts_nc_id_12_data_value = 0
                Else
                    ts_nc_id_8_data_value = 1
                    ts_nc_id_21_data_value = 1
                    ts_nc_id_12_data_value = 0
                End If
                rows = test_setup_dataset.Tables(0).Select("ts_nc_id = 8")
                For Each row As DataRow In rows
                    row("data_value") = ts_nc_id_8_data_value
                Next
                rows = test_setup_dataset.Tables(0).Select("ts_nc_id = 21")
                For Each row As DataRow In rows
                    row("data_value") = ts_nc_id_21_data_value
                Next
                rows = test_setup_dataset.Tables(0).Select("ts_nc_id = 12")
                For Each row As DataRow In rows
                    row("data_value") = ts_nc_id_12_data_value
                Next

                ' The save must come before Clear, because clearing first would send empty tables.
                ref_objects.Pdo.editAssetTestSetupDataset(test_setup_dataset, ref_objects.ActiveSelection.site.site_code)
                test_setup_dataset.Tables.Clear()
                ' Because the parameter is ByRef, the caller's variable now points to the freshly
                ' fetched dataset. AcceptChanges marks it unchanged, so a later edit does not
                ' resend these rows.
                test_setup_dataset = ref_objects.Pdo.getTestSetupDatasetByAsset(asset_org_site, asset_uuid)
                test_setup_dataset.AcceptChanges()
            End If
        End Sub
    End Class
End Namespace
