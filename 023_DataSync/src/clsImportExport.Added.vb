Imports System.IO
Imports belmemex.util

''' <summary>
''' The steps of the asset package import that write the package's tables to the database: the enterprise, site and
''' controller rows the database lacks, the asset's messages and tests, and the catch-up run on the imported asset.
''' </summary>
Partial Public Class clsImportExport

    ''' <summary>The database's stored catch-up on the imported asset, from the package's database version to this one.</summary>
    Private Function runAssetByAssetCatchUp(ByVal asset_org_site As String, ByVal asset_uuid As String) As Boolean
        Return _pdo.runAssetByAssetCatchUp(asset_org_site, asset_uuid, New DataSet, VersionAsNumber(_importPDPDBVersion), VersionAsNumber(CStr(_ui.activeSelection.CurrentDBVersion)))
    End Function

    ''' <summary>The first part of a version "1040.0.0" as a number (1040); 0 for none.</summary>
    Private Shared Function VersionAsNumber(ByVal version As String) As Integer
        Dim number As Integer
        If version Is Nothing OrElse Not Integer.TryParse(version.Split("."c)(0), number) Then Return 0
        Return number
    End Function

    ''' <summary>The rows of a package table (its .pdd schema and .pdx data) whose key the database does not hold yet.</summary>
    Private Function ReadNewRows(ByVal pdd_file_path As String, ByVal table_name As String, ByVal key_column As String, ByVal gmt_event As String) As DataSet
        If Not File.Exists(pdd_file_path) Then Return Nothing
        Dim package_ds As New DataSet
        package_ds.ReadXmlSchema(pdd_file_path)
        package_ds.ReadXml(pdd_file_path.Replace(".pdd", ".pdx"))
        If Not package_ds.Tables.Contains(table_name) Then Return Nothing
        SetUpdateAuditInfo(_ui.activeselection.site.site_code, gmt_event, package_ds)
        Dim current_ds As DataSet = _pdo.getTableDataList(table_name, False, "")
        Dim table As DataTable = package_ds.Tables(table_name)
        For i As Integer = table.Rows.Count - 1 To 0 Step -1
            If current_ds.Tables(0).Select(key_column & " = '" & table.Rows(i)(key_column).ToString.Replace("'", "''") & "'").Length > 0 Then
                table.Rows.RemoveAt(i)
            End If
        Next
        If table.Rows.Count = 0 Then Return Nothing
        Return package_ds
    End Function

    Private Sub insertEnterprise(ByVal enterprise_file_path As String, ByVal gmt_event As String)
        Dim new_rows As DataSet = ReadNewRows(enterprise_file_path, "enterprise", "enterprise_id", gmt_event)
        If new_rows IsNot Nothing Then _pdo.insertDataSyncRefTable(new_rows)
    End Sub

    Private Sub insertSite(ByVal site_file_path As String, ByVal gmt_event As String)
        Dim new_rows As DataSet = ReadNewRows(site_file_path, "site", "site_code", gmt_event)
        If new_rows IsNot Nothing Then _pdo.insertDataSyncRefTable(new_rows)
    End Sub

    Private Sub insertEAC(ByVal eac_file_path As String, ByVal gmt_event As String)
        Dim new_rows As DataSet = ReadNewRows(eac_file_path, "eac", "UUID", gmt_event)
        If new_rows IsNot Nothing Then
            new_rows.DataSetName = "insert_eac"
            _pdo.createEAC(new_rows)
        End If
    End Sub

    ''' <summary>
    ''' A package written by another version of the program may hold columns this database does not have: they are
    ''' dropped from the package's tables before the import writes them.
    ''' </summary>
    Private Sub filterImportDatasetBasedOnSiteVersion(ByRef import_dataset As DataSet)
        For Each table As DataTable In import_dataset.Tables
            Dim structure_ds As DataSet
            Try
                structure_ds = _pdo.getTableDataList(table.TableName, False, "where 1 = 0")
            Catch ex As Exception
                Continue For
            End Try
            If structure_ds Is Nothing OrElse structure_ds.Tables.Count = 0 OrElse structure_ds.Tables(0).Columns.Count = 0 Then Continue For
            For Each column As DataColumn In table.Columns.Cast(Of DataColumn)().ToArray()
                If Not structure_ds.Tables(0).Columns.Contains(column.ColumnName) AndAlso table.PrimaryKey.All(Function(k) k IsNot column) Then
                    table.Columns.Remove(column)
                End If
            Next
        Next
    End Sub

    ''' <summary>The package's messages of the asset that the database does not hold (link: the ones it holds already).</summary>
    Private Sub insertMessage(ByVal import_messages_dataset As DataSet, ByVal import_message_link_dataset As DataSet, ByVal asset_uuid As String)
        Dim messages As DataTable = import_messages_dataset.Tables("messages")
        If messages Is Nothing Then Exit Sub
        If General.isValidDataset(import_message_link_dataset) AndAlso import_message_link_dataset.Tables(0).Columns.Contains("msg_UUID") Then
            For i As Integer = messages.Rows.Count - 1 To 0 Step -1
                If import_message_link_dataset.Tables(0).Select("msg_UUID = '" & messages.Rows(i)("msg_UUID").ToString & "'").Length > 0 Then
                    messages.Rows.RemoveAt(i)
                End If
            Next
        End If
        If messages.Rows.Count = 0 Then Exit Sub
        import_messages_dataset.DataSetName = "insert_message_without_blob_data"
        _pdo.transferAssetMsg(import_messages_dataset)
    End Sub

    ''' <summary>One test of the package, written whole (createTest, forced).</summary>
    Private Sub insertTest(ByRef test_dataset As DataSet, ByVal asset_spa_alarm_reg_dataset As DataSet, ByVal meas_loc_datatable As DataTable, Optional ByRef import_logging As clsLogging = Nothing)
        Try
            _pdo.createTest(test_dataset, Nothing, True, False, 1, True, _ui.activeselection.site.site_code)
        Catch ex As Exception
            If import_logging IsNot Nothing Then import_logging.add("Test could not be imported", clsLogging.logType.EXCEPTION, ex)
            Throw
        End Try
    End Sub

End Class
