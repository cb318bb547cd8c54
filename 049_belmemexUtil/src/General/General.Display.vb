Imports System.Drawing

Namespace belmemex.util

    Partial Public Class General

        ''' <summary>
        ''' A segment's place in the plant for display: the names of its folders from the top folder down to the segment
        ''' itself (the data layer's getBelmeMexSegmentParentsList, segment_level 0 at the site's top; the site's virtual
        ''' segment left out), "\"-separated. display_name is given back the segment's own name.
        ''' </summary>
        Public Shared Function GetDisplayPathIncludingSegment(ByRef pdl As Object, ByVal segment_site As String, ByVal segment_uuid As String, Optional ByRef display_name As String = "") As String
            Dim names As New List(Of String)
            Try
                If Not String.IsNullOrEmpty(segment_uuid) Then
                    Dim parents As DataSet = pdl.getBelmeMexSegmentParentsList(segment_site, segment_uuid)
                    If isValidDataset(parents) Then
                        Dim rows = parents.Tables(0).Select("is_virtual <> '1'", If(parents.Tables(0).Columns.Contains("segment_level"), "segment_level ASC", ""))
                        For Each row In rows
                            Dim name = row("user_tag_ident").ToString
                            If name <> "" Then names.Add(name)
                        Next
                    End If
                End If
            Catch ex As Exception
                Debug.DisplayError(ex, "GetDisplayPathIncludingSegment")
            End Try
            If names.Count > 0 Then display_name = names.Last
            Return String.Join("\", names)
        End Function

        ''' <summary>The display path of a segment (its parents and itself).</summary>
        Public Shared Function GetPathForDisplay(ByRef pdl As Object, ByVal segment_site As String, ByVal segment_uuid As String) As String
            Return GetDisplayPathIncludingSegment(pdl, segment_site, segment_uuid, "")
        End Function

        ''' <summary>
        ''' Where new assets of a segment go: the segment's path, then its "New Assets" folder when one is to be
        ''' made; shortened from the left to max_length characters.
        ''' </summary>
        Public Shared Function GetDisplayNewAssetsSegmentPath(ByRef pdl As Object, ByVal segment_site As String, ByVal segment_uuid As String, ByVal segment_name As String,
                                                              ByVal new_assets_segment_uuid As String, ByVal is_new_folder_needed As Boolean, ByVal max_length As Integer) As String
            Dim path = GetDisplayPathIncludingSegment(pdl, segment_site, segment_uuid, segment_name)
            If is_new_folder_needed OrElse Not String.IsNullOrEmpty(new_assets_segment_uuid) Then path &= "\" & MultiLang.Translate("New Assets")
            If max_length > 3 AndAlso path.Length > max_length Then path = "..." & path.Substring(path.Length - max_length + 3)
            Return path
        End Function

        ''' <summary>A GMT date and time shown in the given time zone, in the program's display form; "" when it is no date.</summary>
        Public Shared Function getDisplayTimeViaTZ(ByVal gmt_date_time As Object, ByVal time_zone As TimeZoneInfo) As String
            If gmt_date_time Is Nothing OrElse IsDBNull(gmt_date_time) Then Return ""
            Dim value As DateTime
            If TypeOf gmt_date_time Is DateTime Then
                value = CDate(gmt_date_time)
            ElseIf Not DateTime.TryParse(gmt_date_time.ToString, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, value) Then
                Return gmt_date_time.ToString
            End If
            value = DateTime.SpecifyKind(value, DateTimeKind.Utc)
            If time_zone IsNot Nothing Then value = TimeZoneInfo.ConvertTimeFromUtc(value, time_zone)
            Return value.ToString(Globalization.CultureInfo.CurrentCulture)
        End Function

        ''' <summary>
        ''' A number typed by the user as text with decimal_places decimals (the current culture's form); the text
        ''' as it was when it is no number. allow_empty keeps an empty text; default_value replaces a text that is no number.
        ''' </summary>
        Public Shared Function convertStringToDoubleString(ByVal text As String, ByVal decimal_places As Integer, Optional ByVal allow_empty As Boolean = False, Optional ByVal default_value As Object = Nothing) As String
            If String.IsNullOrWhiteSpace(text) Then
                If allow_empty Then Return ""
                If default_value IsNot Nothing Then Return default_value.ToString
                Return text
            End If
            Dim value As Double
            If Double.TryParse(text, Globalization.NumberStyles.Any, Globalization.CultureInfo.CurrentCulture, value) Then
                Return value.ToString("F" & Math.Max(0, decimal_places), Globalization.CultureInfo.CurrentCulture)
            End If
            If default_value IsNot Nothing Then Return default_value.ToString
            Return text
        End Function

        ''' <summary>The size a text takes when drawn with the font (whole pixels, rounded up; it widens to SizeF where a caller keeps one).</summary>
        Public Shared Function MeasureDisplayStringWidth(ByVal graphics As Graphics, ByVal text As String, ByVal font As Font) As Size
            If String.IsNullOrEmpty(text) Then Return Size.Empty
            Return Size.Ceiling(graphics.MeasureString(text, font))
        End Function

        ''' <summary>The selection's asset from the first row of an asset list (getAssetsList's columns); an empty asset without one.</summary>
        Public Shared Function generateActiveSelectionAssetObject(ByRef pdo As Object, ByVal asset_uuid As String, ByVal assets_list As DataSet, ByVal asset_full_path As String) As selection.Asset
            Dim asset As New selection.Asset
            If Not isValidDataset(assets_list) Then Return asset
            Dim table = assets_list.Tables(0)
            Dim rows = table.Select()
            Dim row As DataRow = rows(0)
            If table.Columns.Contains("asset_UUID") Then
                For Each r In rows
                    If String.Equals(r("asset_UUID").ToString, asset_uuid, StringComparison.OrdinalIgnoreCase) Then row = r : Exit For
                Next
            End If
            Dim text = Function(column As String) As String
                           If table.Columns.Contains(column) AndAlso Not row.IsNull(column) Then Return row(column).ToString
                           Return ""
                       End Function
            asset.asset_UUID = If(text("asset_UUID") <> "", text("asset_UUID"), asset_uuid)
            asset.asset_org_site = text("asset_org_site")
            asset.name = If(text("user_tag_ident") <> "", text("user_tag_ident"), text("name"))
            asset.user_tag_ident = text("user_tag_ident")
            asset.as_db_site = text("as_db_site")
            asset.as_db_id = text("as_db_id")
            asset.as_type_code = text("as_type_code")
            asset.belmemex_as_type_id = text("belmemex_as_type_id")
            asset.belmemex_as_type_name = text("belmemex_as_type_name")
            asset.asset_segmentsite = If(text("segment_site") <> "", text("segment_site"), text("asset_segmentsite"))
            asset.asset_segment_uuid = If(text("segment_uuid") <> "", text("segment_uuid"), text("asset_segment_uuid"))
            asset.asset_location = asset_full_path
            asset.lc_color_code = text("lc_color_code")
            asset.lc_health_level_id = text("lc_health_level_id")
            asset.belmemex_health_name = text("belmemex_health_name")
            asset.lc_user_as_tag = text("lc_user_as_tag")
            asset.lc_aa_tmp_id = text("lc_aa_tmp_id")
            asset.lc_aa_local_as = text("lc_aa_local_as")
            asset.lc_model_created = text("lc_model_created")
            asset.model.model_id = text("model_id")
            asset.model.model_db_site = text("model_db_site")
            asset.model.model_db_id = text("model_db_id")
            Integer.TryParse(text("drive_on_asset"), asset.drive_on_asset)
            Integer.TryParse(text("excite_type"), asset.excite_type)
            Return asset
        End Function

        ''' <summary>
        ''' Whether a PdMAEYE unit on a segment has a channel test setup (the data layer's channel test setups of
        ''' the segment) and SCMs whose configuration matches the recommended one (scm_config_matches of the unit's
        ''' SCM list, when the data layer gives that column).
        ''' </summary>
        Public Shared Sub doesEAMHaveValidSCMAndChannelTestSetup(ByRef pdo As Object, ByVal eam_uuid As String, ByVal segment_site As String, ByVal segment_uuid As String,
                                                                  ByRef test_setup_is_valid As Boolean, ByRef scms_are_valid As Boolean)
            test_setup_is_valid = False
            scms_are_valid = True
            Try
                Dim setups As DataSet = pdo.getChannelTestSetupDatasetBySegment(segment_uuid)
                test_setup_is_valid = isValidDataset(setups)
                Dim scms As DataSet = pdo.getSCMInfoOnEAM(eam_uuid)
                If isValidDataset(scms) AndAlso scms.Tables(0).Columns.Contains("scm_config_matches") Then
                    For Each r As DataRow In scms.Tables(0).Rows
                        If r("scm_config_matches").ToString = "0" Then scms_are_valid = False
                    Next
                End If
            Catch ex As Exception
                Debug.DisplayError(ex, "doesEAMHaveValidSCMAndChannelTestSetup")
            End Try
        End Sub

    End Class

End Namespace
