Namespace belmemex.util

    ''' <summary>
    ''' The SCM (signal conditioning module) work of a PdMAEYE unit that several windows share: its channel
    ''' test setup with SCM configuration, the SCM correction rows, and the over-range check of a
    ''' configuration. All data goes through the data layer (pdo).
    ''' </summary>
    Public Class SCMInterfaces

        Private ReadOnly _pdo As Object
        Private ReadOnly _ui As Object

        Public Sub New(ByVal pdo As Object, ByVal ui As Object)
            _pdo = pdo
            _ui = ui
        End Sub

        ''' <summary>
        ''' A new channel test setup of a unit for an asset assignment, from the data layer's template
        ''' (getChannelTSAndSCMTemplate): the channel row (asset type, multi mode, assignment; its key left
        ''' empty for the insert to give), its place on the segment, the asset type's global test setup
        ''' items, the unit's SCMs and slots of that assignment, and the asset type's test locations
        ''' (those of a drive when the segment has one), ready for createChannelEAMTSAndSCM.
        ''' </summary>
        Public Function buildChannelEAMTSAndSCM(ByVal belmemex_as_type_id As String, ByVal multi_mode As String, ByVal eam_uuid As String, ByVal asset_assignment As String,
                                                ByVal segment_site As String, ByVal segment_uuid As String, Optional ByVal has_drive As Boolean = False) As DataSet
            Dim ds As DataSet = _pdo.getChannelTSAndSCMTemplate(belmemex_as_type_id, multi_mode, eam_uuid, asset_assignment, "", has_drive)
            Dim channel As DataRow = ds.Tables("q_belmemex_channel").NewRow
            channel("belmemex_as_type_id") = belmemex_as_type_id
            channel("multi_mode") = multi_mode
            channel("asset_assignment") = asset_assignment
            ds.Tables("q_belmemex_channel").Rows.Add(channel)
            If segment_uuid <> "" Then ds.Tables("q_belmemex_channel_on_segment").Rows.Add(NewRow(ds, "q_belmemex_channel_on_segment", "segment_UUID", segment_uuid, "asset_assignment", asset_assignment))
            For Each row As DataRow In ds.Tables("q_belmemex_channel_ts_data_by_belmemex_global").Rows
                ds.Tables("q_belmemex_ts_channel_num_data").Rows.Add(NewRow(ds, "q_belmemex_ts_channel_num_data", "channel_ts_id", row("channel_ts_id")))
            Next
            For Each row As DataRow In ds.Tables("q_belmemex_channel_items_by_belmemex_global").Select("asset_assignment = '" & asset_assignment & "'")
                ds.Tables("q_belmemex_channel_items").Rows.Add(NewRow(ds, "q_belmemex_channel_items", "belmemex_as_sect_id", row("belmemex_as_sect_id"), "slot", row("slot"), "application_type", row("application_type")))
                If ds.Tables("q_belmemex_scm_on_channel").Select("scm_serial_number = '" & row("scm_serial_number").ToString & "'").Length = 0 Then
                    ds.Tables("q_belmemex_scm_on_channel").Rows.Add(NewRow(ds, "q_belmemex_scm_on_channel", "scm_serial_number", row("scm_serial_number")))
                End If
            Next
            For Each row As DataRow In ds.Tables("q_belmemex_test_locations_by_belmemex_asset_type").Select("has_drive = " & If(has_drive, "1", "0"))
                ds.Tables("q_belmemex_ts_channel_test_location_by_channel_id").Rows.Add(NewRow(ds, "q_belmemex_ts_channel_test_location_by_channel_id", "belmemex_tech_class_id", row("belmemex_tech_class_id"), "belmemex_as_sect_id", row("belmemex_as_sect_id")))
            Next
            Return ds
        End Function

        Private Shared Function NewRow(ByVal ds As DataSet, ByVal table As String, ByVal ParamArray name_values() As Object) As DataRow
            Dim row As DataRow = ds.Tables(table).NewRow
            For i As Integer = 0 To name_values.Length - 2 Step 2
                row(CStr(name_values(i))) = name_values(i + 1)
            Next
            Return row
        End Function

        ''' <summary>
        ''' Brings a unit's SCM correction rows in line with its SCMs: when a stored correction no longer
        ''' matches an SCM (serial, physical type, slot) or an SCM has none, the corrections are removed and
        ''' built again from the global correction defaults of each slot. False when writing failed.
        ''' </summary>
        Public Function SCMCorrectionChangeRoutine(ByVal eam_uuid As String) As Boolean
            Dim corrections As DataSet = _pdo.getSCMCorrections(, eam_uuid)
            Dim rebuild As Boolean = True
            If corrections.Tables(0).Rows.Count > 0 Then
                rebuild = False
                Dim scms As DataSet = _pdo.getSCMInfoOnEAM(eam_uuid)
                For Each row As DataRow In scms.Tables(0).Rows
                    If corrections.Tables(0).Select(MatchFilter(row)).Length = 0 Then rebuild = True : Exit For
                Next
                If Not rebuild Then
                    For Each row As DataRow In corrections.Tables(0).Rows
                        If scms.Tables(0).Select(MatchFilter(row)).Length = 0 Then rebuild = True : Exit For
                    Next
                End If
                If rebuild Then _pdo.removeSCMCorrections(corrections)
            End If
            If Not rebuild Then Return True
            Return _pdo.createSCMCorrectionInfo(BuildSCMCorrectionInfo(eam_uuid))
        End Function

        Private Shared Function MatchFilter(ByVal row As DataRow) As String
            Return "scm_serial_number='" & row("scm_serial_number").ToString & "' and scm_physical_type='" & row("scm_physical_type").ToString & "' and slot='" & row("slot").ToString & "'"
        End Function

        Private Function BuildSCMCorrectionInfo(ByVal eam_uuid As String) As DataSet
            Dim ds As DataSet = _pdo.getSCMCorrectionsTemplate(eam_uuid)
            For Each scm As DataRow In ds.Tables("q_belmemex_scm_info_on_eam").Rows
                For Each correction As DataRow In ds.Tables("q_belmemex_ref_belmemex_scm_global_correction_info").Select("slot='" & scm("slot").ToString & "'")
                    Dim row As DataRow = ds.Tables("q_belmemex_scm_correction_info").NewRow
                    row("scm_serial_number") = scm("scm_serial_number").ToString.Trim
                    row("scm_physical_type") = scm("scm_physical_type").ToString.Trim
                    row("slot") = scm("slot").ToString.Trim
                    row("ts_nc_id") = correction("ts_nc_id").ToString.Trim
                    row("data_value") = correction("data_value").ToString.Trim
                    ds.Tables("q_belmemex_scm_correction_info").Rows.Add(row)
                Next
            Next
            Return ds
        End Function

        ''' <summary>
        ''' True when a slot's chosen SCM configuration value is outside the range its row allows (columns
        ''' min_value / max_value, when the configuration gives them); the slots are listed in overrange_slots.
        ''' </summary>
        Public Function doesEAMTestSetupHaveOverrange(ByVal scm_config_dataset As DataSet, ByRef overrange_slots As String) As Boolean
            overrange_slots = ""
            Dim slots As New List(Of String)
            For Each table As DataTable In scm_config_dataset.Tables
                If Not (table.Columns.Contains("scm_physical_configuration_value") AndAlso table.Columns.Contains("max_value")) Then Continue For
                For Each row As DataRow In table.Rows
                    If row.RowState = DataRowState.Deleted Then Continue For
                    Dim value, low, high As Double
                    If Not Double.TryParse(row("scm_physical_configuration_value").ToString, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, value) Then Continue For
                    If Double.TryParse(row("max_value").ToString, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, high) AndAlso value > high OrElse
                       table.Columns.Contains("min_value") AndAlso Double.TryParse(row("min_value").ToString, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, low) AndAlso value < low Then
                        Dim slot As String = If(table.Columns.Contains("slot"), row("slot").ToString, "")
                        If Not slots.Contains(slot) Then slots.Add(slot)
                    End If
                Next
            Next
            overrange_slots = String.Join(", ", slots)
            Return slots.Count > 0
        End Function

    End Class

End Namespace
