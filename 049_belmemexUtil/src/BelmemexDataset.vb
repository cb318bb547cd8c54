Namespace belmemex.util

    ''' <summary>The program's DataSet, with the splitting and templates the data layer uses.</summary>
    Public Class BelmemexDataset
        Inherits DataSet

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal dataset_name As String)
            MyBase.New(dataset_name)
        End Sub

        ''' <summary>
        ''' The rows of the first table split into datasets of at most rows_per_dataset rows each
        ''' (same table and dataset names); one empty copy when there are no rows.
        ''' </summary>
        Public Shared Function ConvertDatasetToArray(ByVal ds As DataSet, ByVal rows_per_dataset As Integer) As DataSet()
            Dim result As New List(Of DataSet)
            If ds Is Nothing OrElse ds.Tables.Count = 0 Then Return result.ToArray
            Dim table = ds.Tables(0)
            If rows_per_dataset < 1 Then rows_per_dataset = 1
            Dim part As DataSet = Nothing
            For i As Integer = 0 To table.Rows.Count - 1
                If i Mod rows_per_dataset = 0 Then
                    part = New DataSet(ds.DataSetName)
                    part.Tables.Add(table.Clone)
                    result.Add(part)
                End If
                part.Tables(0).ImportRow(table.Rows(i))
            Next
            If result.Count = 0 Then
                Dim empty As New DataSet(ds.DataSetName)
                empty.Tables.Add(table.Clone)
                result.Add(empty)
            End If
            Return result.ToArray
        End Function

        ''' <summary>Assets handed to the data layer in one call: table MultiAssetDataset (asset_org_site, asset_UUID, asset_id).</summary>
        Public Shared Function GetMultiAssetDataset() As DataSet
            Dim ds As New DataSet("MultiAssetDataset")
            Dim table = ds.Tables.Add("MultiAssetDataset")
            For Each name In {"asset_org_site", "asset_UUID", "asset_id"}
                table.Columns.Add(name)
            Next
            Return ds
        End Function

        ''' <summary>The rows a data-layer call takes, in a table named after the call (its key user_g_aa_id).</summary>
        Public Shared Function GetMultiDataSetForPDOCall(ByVal call_name As String) As DataSet
            Dim ds As New DataSet(call_name)
            Dim table = ds.Tables.Add(call_name)
            table.Columns.Add("user_g_aa_id")
            table.Columns.Add("asset_org_site")
            table.Columns.Add("asset_UUID")
            Return ds
        End Function

        ''' <summary>An empty multi-selection of assets, as the active selection keeps it.</summary>
        Public Shared Function GetMultiSelectDataset() As DataSet
            Return New selection.ActiveSelection().UIMultiSelectionDataSet
        End Function

        ''' <summary>An empty set of warning limits of a user template (the inner data_value dataset, table User_AA_Mlocs).</summary>
        Public Shared Function GetUserInnerAADataset() As DataSet
            Return NewAAMlocsDataset("User_AA_Mlocs")
        End Function

        ''' <summary>An empty set of warning limits of an asset (the inner data_value dataset, table Asset_AA_Mlocs).</summary>
        Public Shared Function GetAssetInnerAADataset() As DataSet
            Return NewAAMlocsDataset("Asset_AA_Mlocs")
        End Function

        Private Shared Function NewAAMlocsDataset(ByVal table_name As String) As DataSet
            Dim ds As New DataSet("NewDataSet")
            Dim table = ds.Tables.Add(table_name)
            For Each name In {"belmemex_mloc_id", "severity_rank_id", "calc_type_id", "belmemex_as_sect_id", "value", "lc_color_code", "additional_belmemex_mloc_id", "rstat_type_code"}
                table.Columns.Add(name)
            Next
            Return ds
        End Function

        ''' <summary>An empty batch for the alert/alarm rating: table AABatchData with the columns its callers fill and read.</summary>
        Public Shared Function GetAlarmDataset() As DataSet
            Dim ds As New DataSet("DatasetAlertAlarm")
            Dim table = ds.Tables.Add("AABatchData")
            For Each name In {"asset_org_site", "asset_uuid", "belmemex_mloc_id", "belmemex_mloc_type_id", "belmemex_mloc_base_type_id",
                              "belmemex_as_sect_id", "data_value", "data_status", "display_label", "display_color", "severity_rank",
                              "baseline_value", "baseline_status", "baseline_display_label", "baseline_display_color", "baseline_severity_rank",
                              "belmemex_eu_name", "belmemex_ml_name", "test_type_id", "meas_loc_UUID", "eu_db_site", "eu_db_id", "eu_type_code",
                              "tech_class_name", "belmemex_tech_type_id", "Precision", "gmt_event", "display_gmt_event"}
                table.Columns.Add(name)
            Next
            ' White until rated, as in DatasetAlertAlarm: the exception lookup hands these on as Strings.
            table.Columns("display_color").DefaultValue = "255,255,255"
            table.Columns("baseline_display_color").DefaultValue = "255,255,255"
            ' Two decimals where a caller sets none, as in DatasetAlertAlarm (the result grids read it for every value).
            table.Columns("Precision").DefaultValue = "2"
            Return ds
        End Function

    End Class

End Namespace
