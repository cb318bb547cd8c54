Namespace belmemex.util

    ''' <summary>Asset look-ups through the data layer (the PDL object, late-bound) that several parts share.</summary>
    Partial Public Class General

        ''' <summary>
        ''' The dataset stored in the first row's column_name: its XML, as bytes, as base64 text or as plain
        ''' XML text (General.DataSetToByteArray writes it). An empty DataSet when there is none.
        ''' </summary>
        Public Shared Function GetInnerDataSet(ByVal ds As DataSet, ByVal column_name As String) As DataSet
            Dim inner As New DataSet
            If Not isValidDataset(ds) OrElse Not ds.Tables(0).Columns.Contains(column_name) Then Return inner
            Dim value As Object = ds.Tables(0).Rows(0)(column_name)
            If value Is Nothing OrElse value Is DBNull.Value Then Return inner
            Dim bytes As Byte() = TryCast(value, Byte())
            If bytes Is Nothing Then
                Dim text As String = value.ToString.Trim
                If text = "" Then Return inner
                If text.StartsWith("<") Then
                    inner.ReadXml(New StringReader(text), XmlReadMode.Auto)
                    Return inner
                End If
                bytes = Convert.FromBase64String(text)
            End If
            Using ms As New MemoryStream(bytes)
                inner.ReadXml(ms, XmlReadMode.Auto)
            End Using
            Return inner
        End Function

        ''' <summary>
        ''' The alert/alarm settings of every asset in the list's table, in one data set: each table of each
        ''' asset's settings, its rows marked with the asset's asset_UUID (GetAAFromDataSet takes one back).
        ''' </summary>
        Public Shared Function GetAASettingsDataSet(ByRef pdl As Object, ByVal asset_list As DataSet, ByVal table_name As String) As DataSet
            Dim all As New DataSet
            If Not isValidDatatable(asset_list, table_name) Then Return all
            For Each row As DataRow In asset_list.Tables(table_name).Rows
                Dim tmp_id As String = If(row.Table.Columns.Contains("lc_aa_tmp_id"), row("lc_aa_tmp_id").ToString, "")
                Dim settings As DataSet = GetAASettingsDataSet(pdl, row("asset_org_site").ToString, row("asset_UUID").ToString, tmp_id)
                For Each table As DataTable In settings.Tables
                    Dim copy As DataTable = table.Copy()
                    If Not copy.Columns.Contains("asset_UUID") Then
                        copy.Columns.Add("asset_UUID", GetType(String))
                        For Each r As DataRow In copy.Rows
                            r("asset_UUID") = row("asset_UUID").ToString
                        Next
                    End If
                    all.Merge(copy, False, MissingSchemaAction.Add)
                Next
            Next
            Return all
        End Function

        ''' <summary>One asset's alert/alarm settings, taken from the set GetAASettingsDataSet made for a list.</summary>
        Public Shared Function GetAAFromDataSet(ByVal all As DataSet, ByVal asset_org_site As String, ByVal asset_uuid As String,
                                                ByVal lc_aa_local_as As Object, ByVal lc_aa_tmp_id As Object) As DataSet
            Dim result As New DataSet
            If all Is Nothing Then Return result
            For Each table As DataTable In all.Tables
                Dim copy As DataTable = table.Clone()
                If table.Columns.Contains("asset_UUID") Then
                    For Each r As DataRow In table.Select("asset_UUID = '" & asset_uuid.Replace("'", "''") & "'")
                        copy.ImportRow(r)
                    Next
                End If
                result.Tables.Add(copy)
            Next
            Return result
        End Function

        ''' <summary>
        ''' The alert/alarm limits that apply to an asset (rows belmemex_mloc_id, calc_type_id, value in the
        ''' first table, asset_aa_mlocs): its own limits, or, when it has none and its lc_aa_local_as is 0, those
        ''' of its template lc_aa_tmp_id. asset_dataset is the asset's getAssetsList result (read when not given).
        ''' An empty DataSet when neither gives limits.
        ''' </summary>
        Public Shared Function GetAASettingsDataSet(ByRef pdl As Object, ByVal asset_org_site As String, ByVal asset_uuid As String, ByVal lc_aa_tmp_id As String, Optional ByVal asset_dataset As DataSet = Nothing) As DataSet
            Dim settings As DataSet = GetInnerDataSet(pdl.getAssetAA(asset_uuid), "data_value")
            If settings.Tables.Contains("user_aa_mlocs") Then settings.Tables("user_aa_mlocs").TableName = "asset_aa_mlocs"
            If settings.Tables.Contains("asset_aa_mlocs") Then Return settings

            If asset_dataset Is Nothing Then asset_dataset = pdl.getAssetsList(asset_org_site, asset_uuid, False)
            Dim local_as As String = ""
            If isValidDatatable(asset_dataset, "asset") AndAlso asset_dataset.Tables("asset").Columns.Contains("lc_aa_local_as") Then
                local_as = asset_dataset.Tables("asset").Rows(0)("lc_aa_local_as").ToString
            End If
            If local_as = "0" AndAlso Not String.IsNullOrEmpty(lc_aa_tmp_id) Then
                Dim tmp_ids As New DataSet
                tmp_ids.Tables.Add(New DataTable("q_belmemex_aa_user_by_tmp_id"))
                tmp_ids.Tables(0).Columns.Add("user_g_aa_id", GetType(String))
                tmp_ids.Tables(0).Rows.Add(lc_aa_tmp_id)
                settings = GetInnerDataSet(pdl.getUserAAByTmpID(tmp_ids), "data_value")
                If settings.Tables.Contains("user_aa_mlocs") Then settings.Tables("user_aa_mlocs").TableName = "asset_aa_mlocs"
            End If
            Return settings
        End Function

        ''' <summary>
        ''' The asset's place in the plant: the names of its segments from the top down as the data layer joins
        ''' them ("\"-separated segment_name_path of its first segment row), then display_name when one is given.
        ''' "" when the data layer gives no segment.
        ''' </summary>
        Public Shared Function GetAssetParentDisplayPath(ByRef pdl As Object, ByVal asset_uuid As String, ByVal asset_org_site As String, ByVal display_name As String) As String
            Dim names As New List(Of String)
            Try
                Dim parents As DataSet = pdl.getBelmeMexAssetParentsByAssetList(asset_org_site, asset_uuid)
                If isValidDataset(parents) Then
                    names.Add(parents.Tables(0).Rows(0)("segment_name_path").ToString)
                End If
            Catch ex As Exception
                Debug.DisplayError(ex, "GetAssetParentDisplayPath")
            End Try
            If Not String.IsNullOrEmpty(display_name) Then names.Add(display_name)
            Return String.Join("\", names)
        End Function

        ''' <summary>
        ''' Makes the asset the main window's active asset: its row from the data layer
        ''' (getAssetsListbySite) fills the fields of UI.activeSelection.asset that its columns name.
        ''' Without an asset, no asset is selected.
        ''' </summary>
        Public Shared Sub setAssetActiveSelection(ByVal ui As Object, ByVal pdo As Object, Optional ByVal asset_org_site As String = "", Optional ByVal asset_UUID As String = "")
            If asset_UUID = "" Then
                ui.activeSelection.asset = New selection.Asset
                Exit Sub
            End If
            Dim assets As DataSet = pdo.getAssetsListbySite("", asset_UUID)
            If Not isValidDataset(assets) Then Exit Sub
            Dim row As DataRow = assets.Tables(0).Rows(0)
            Dim asset As selection.Asset = ui.activeSelection.asset
            For Each field In GetType(selection.Asset).GetFields
                If row.Table.Columns.Contains(field.Name) AndAlso Not IsDBNull(row(field.Name)) Then
                    field.SetValue(asset, If(field.FieldType Is GetType(String), row(field.Name).ToString, Convert.ChangeType(row(field.Name), field.FieldType)))
                End If
            Next
            asset.asset_org_site = asset_org_site
            asset.asset_UUID = asset_UUID
        End Sub

        ''' <summary>
        ''' The asset's health level (asset lc_health_level_id) with its name and colour as "r,g,b" from
        ''' the data layer's health levels (health_level_type). False when it cannot be read; the level
        ''' is then default_level when one is given.
        ''' </summary>
        Public Shared Function GetHealthLevel(ByVal pdo As Object, ByVal asset_org_site As String, ByVal asset_UUID As String,
                                              ByRef health_level As Integer, ByRef health_name As String, ByRef health_rgb_color As String,
                                              Optional ByVal default_level As Integer = -1) As Boolean
            Try
                health_level = CInt(pdo.getAssetHealthLevelID(asset_org_site, asset_UUID))
                Dim levels As DataSet = pdo.getHealthLevel()
                If isValidDataset(levels) Then
                    For Each row As DataRow In levels.Tables(0).Rows
                        If row("health_lev_type_code").ToString <> health_level.ToString Then Continue For
                        health_name = If(row.Table.Columns.Contains("belmemex_health_name") AndAlso Not IsDBNull(row("belmemex_health_name")), row("belmemex_health_name").ToString, row("name").ToString)
                        If row.Table.Columns.Contains("lc_color_code") AndAlso Not IsDBNull(row("lc_color_code")) Then
                            Dim color As Integer = CInt(row("lc_color_code"))
                            health_rgb_color = (color And &HFF) & "," & ((color >> 8) And &HFF) & "," & ((color >> 16) And &HFF)
                        End If
                        Return True
                    Next
                End If
            Catch ex As Exception
                Debug.DisplayError(ex, "GetHealthLevel")
            End Try
            If default_level <> -1 Then health_level = default_level
            Return False
        End Function

        ''' <summary>
        ''' Whether an asset (of asset type belmemex_as_type_id) may be placed in a folder: the folder must exist, and the
        ''' deleted-assets (segment type 3) and new-assets (type 4) folders take no asset placed by the user. why receives
        ''' the reason when it may not. segment_dataset: the folder as already read, or Nothing to read it here.
        ''' </summary>
        Public Shared Function canAssetBeTransferredToSegment(ByVal pdo As Object, ByVal segment_uuid As String, ByVal belmemex_as_type_id As String,
                                                              ByVal segment_dataset As DataSet, ByVal show_reason As Boolean, ByRef why As String) As Boolean
            If segment_dataset Is Nothing Then segment_dataset = pdo.getSegment(segment_uuid)
            If Not isValidDataset(segment_dataset) OrElse Not segment_dataset.Tables.Contains("segment") Then
                why = MultiLang.Translate("The destination folder does not exist.")
                Return False
            End If
            Dim segment_row As DataRow = segment_dataset.Tables("segment").Rows(0)
            If segment_row.Table.Columns.Contains("sg_type_code") AndAlso Not segment_row.IsNull("sg_type_code") Then
                Select Case segment_row("sg_type_code").ToString
                    Case "3", "4"
                        why = MultiLang.TranslateFormat("Assets cannot be placed in the folder '{0}'.", segment_row("name"))
                        Return False
                End Select
            End If
            why = ""
            Return True
        End Function

    End Class

End Namespace
