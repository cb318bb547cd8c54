' Rebuilds the configuration of one EAM across every segment row returned for it, with a progress
' form shown while it runs. createEAMConfiguration first removes the channels on the first segment
' and the EAM's stored SCM corrections. It then replaces each segment's measurement locations. The
' first row builds and creates the channel, test setup, SCM, messages and configuration history,
' and every later row only links that same channel to its segment. Each row also queues a link
' task and checks SCM validity. The private helpers handle measurement location creation, history
' rows, channel removal, SCM correction resync and null-safe column reads.
Imports AssetManager.UserInterface
Imports Newtonsoft.Json
Imports belmemex.eac.Server
Imports belmemexDefinitions
Imports System.Data.SqlClient
Imports pdmaeac.Task
Imports pdmaeacdef.Definitions
Namespace belmemex.assetmanager
Partial Public Class FormEACSiteManager
    Inherits Global.belmemex.util.BelmemexForm

    ''' <summary>
    ''' Returns True only when the first row's create and correction calls succeed; later rows never
    ''' change the result.
    ''' </summary>
    Public Function createEAMConfiguration(ByVal eac_uuid As String, ByVal eam_uuid As String) As Boolean
        Dim result As Boolean = False

        Dim ds_sites As New DataSet
        Dim progressForm As New FormProgressBar
        Try
            ds_sites = PdO.getSegmentConnectionInfo("", eam_uuid)
            If ds_sites.Tables(0).Rows.Count > 0 Then
                ' Both settings come only from the first row and apply to all segments, falling
                ' back to "1" when the column is missing, null or blank.
                Dim asset_type_id As String = getColumnValOrDefault(ds_sites.Tables(0).Rows(0), "belmemex_as_type_id", "1")
                Dim multi_mode As String = getColumnValOrDefault(ds_sites.Tables(0).Rows(0), "multi_mode", "1")
                Dim segment_uuid As String = ds_sites.Tables(0).Rows(0)("segment_uuid").ToString.Trim
                Dim asset_assignment As String = ""
                Dim channel_uuid As String = ""

                Dim eacDataSet As New DataSet
                Dim current_asset_info As DataRow
                Dim dt_sites() As DataRow = ds_sites.Tables(0).Select("", "channel_on_seg_asset_assignment asc")
                ' These flags make the SCM warning appear at most once and the full channel build
                ' happen only on the first row.
                Dim showSCMSampleRateWarning As Boolean = True
                Dim doSCMTestSetupAndChannelCreation As Boolean = True

                ' The progress maximum is rows*2 + 3 + (rows - 1); with 3 segment rows it is 6 + 3
                ' + 2 = 11.
                progressForm.formInitialize(Global.belmemex.util.MultiLang.Translate("Setting PdMAEYE to Normal"), (ds_sites.Tables(0).Rows.Count * 2) + 3 + (ds_sites.Tables(0).Rows.Count - 1))
                progressForm.Show()

                progressForm.SetStatusValueAndIncreaseProgressValue = Global.belmemex.util.MultiLang.Translate("Removing previous Channel")
                ' At this point segment_uuid still holds the first row's value, so only channels
                ' on that segment are removed.
                removeChannelViaSegment(segment_uuid)

                progressForm.SetStatusValueAndIncreaseProgressValue = Global.belmemex.util.MultiLang.Translate("Removing SCM Corrections")
                eacDataSet = PdO.getSCMCorrections(, eam_uuid)

                PdO.removeSCMCorrections(eacDataSet)

                For Each current_asset_info In ds_sites.Tables(0).Rows
                    Dim segment_site As String = current_asset_info("segment_site").ToString.Trim
                    Dim show_progressbar As Boolean = False
                    ' The comparison is against "1" after trimming, so any other value, including
                    ' "true", leaves the flag False.
                    If current_asset_info("segment_has_drive").ToString.Trim = "1" Then
                        show_progressbar = True
                    End If

                    ' segment_uuid is overwritten for every row, so all later steps use the
                    ' current row's segment.
                    segment_uuid = current_asset_info("segment_uuid").ToString.Trim
                    asset_assignment = getColumnValOrDefault(current_asset_info, "channel_on_seg_asset_assignment", "1")
                    progressForm.SetStatusValueAndIncreaseProgressValue = Global.belmemex.util.MultiLang.TranslateFormat("Removing Segment MeasLocations for Asset Assignment {0}", asset_assignment)
                    ' Existing locations are removed before the rebuild, because
                    ' createSegmentMeasLocationDataset only inserts when the segment has none for
                    ' the asset type.
                    PdO.removeSegmentMeasLocation(segment_uuid)
                    progressForm.SetStatusValueAndIncreaseProgressValue = Global.belmemex.util.MultiLang.TranslateFormat("Creating New Segment MeasLocations for Asset Assignment {0}", asset_assignment)
                    createSegmentMeasLocationDataset(segment_site, segment_uuid, asset_type_id)
                    eacDataSet = New DataSet

                    If doSCMTestSetupAndChannelCreation Then
                        progressForm.SetStatusValueAndIncreaseProgressValue = Global.belmemex.util.MultiLang.TranslateFormat("Creating New Test Setup And SCM Configurations for Asset Assignment {0}", asset_assignment)
                        Dim sci As Global.belmemex.util.SCMInterfaces = New Global.belmemex.util.SCMInterfaces(PdO, UI)
                        eacDataSet = sci.buildChannelEAMTSAndSCM(asset_type_id, multi_mode, eam_uuid, asset_assignment, segment_site, segment_uuid, show_progressbar)

                        result = PdO.createChannelEAMTSAndSCM(eacDataSet, , segment_site)

                        progressForm.SetStatusValueAndIncreaseProgressValue = Global.belmemex.util.MultiLang.TranslateFormat("Creating Channel Messages for Asset Assignment {0}", asset_assignment)
                        PdO.createMultipleChannelMsgs(eacDataSet, , segment_site)

                        ' Combined with the create result, so the function returns True only when both
                        ' the creation and the correction routine for the first row succeed.
                        result = result And sci.SCMCorrectionChangeRoutine(eam_uuid)

                        ' This channel UUID is reused by all later rows. It comes from the first
                        ' row of q_belmemex_channel in the built dataset.
                        channel_uuid = eacDataSet.Tables("q_belmemex_channel").Rows(0)("UUID").ToString

                        progressForm.SetStatusValueAndIncreaseProgressValue = Global.belmemex.util.MultiLang.TranslateFormat("Creating Config. History for Asset Assignment {0}", asset_assignment)
                        addEAMConfigurationHistory(eam_uuid, channel_uuid, segment_uuid)

                        ' Clearing the flag sends every later row to the Else branch, which links
                        ' the first row's channel_uuid.
                        doSCMTestSetupAndChannelCreation = False
                    Else
                        progressForm.SetStatusValueAndIncreaseProgressValue = Global.belmemex.util.MultiLang.TranslateFormat("Creating Channel on Segment for Asset Assignment {0}", asset_assignment)

                        ' The returned dataset supplies the q_belmemex_channel_on_segment table,
                        ' whose NewRow gives a correctly shaped row for the new link.
                        eacDataSet = PdO.getChannelOnSegment(, , True)

                        Dim newRow As DataRow = eacDataSet.Tables("q_belmemex_channel_on_segment").NewRow()
                        newRow("channel_UUID") = channel_uuid
                        newRow("segment_uuid") = segment_uuid
                        newRow("asset_assignment") = asset_assignment

                        eacDataSet.Tables("q_belmemex_channel_on_segment").Rows.Add(newRow)
                        PdO.CreateChannelOnSegment(eacDataSet)
                    End If
                    ' The JSON is built by concatenation as processLinkEAMToSegment > dataArea >
                    ' {process: {}, linkEAMToSegment: {eam_uuid, segment_site, segment_uuid}}, and
                    ' one task is queued per segment row.
                    Dim task_belmemex_command As String = "{""processLinkEAMToSegment"": {""dataArea"": {""process"": { },""linkEAMToSegment"": {""eam_uuid"": """ & eam_uuid & """ , ""segment_site"" : """ & segment_site & """, ""segment_uuid"": """ & segment_uuid & """ } } } }"
                    createEacTask(eac_uuid, task_belmemex_command, "")

                    Dim test_setup_is_valid As Boolean
                    Dim scms_are_valid As Boolean
                    ' Only scms_are_valid is read afterwards; test_setup_is_valid is not used in
                    ' this method.
                    Global.belmemex.util.General.doesEAMHaveValidSCMAndChannelTestSetup(PdO, eam_uuid, segment_site, segment_uuid, test_setup_is_valid, scms_are_valid)
                    If Not scms_are_valid Then
                        If showSCMSampleRateWarning Then
                            MessageBox.Show(Global.belmemex.util.MultiLang.TranslateFormat("The PdMAEYE SCM Configurations do not match the recommended values.{0}Please check the SCM Configuration", Environment.NewLine), Global.belmemex.util.MultiLang.Translate("SCM Application Type Mismatch"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                        ' Cleared whether or not the box was shown, so several invalid segments
                        ' produce a single message.
                        showSCMSampleRateWarning = False
                    End If

                Next
            End If


        Catch ex As Exception
            ' Any exception stops the remaining rows, and steps already done for earlier rows are
            ' not undone.
            result = False
        Finally
            ' Runs on both the success and the exception path, so the progress form never stays
            ' open.
            progressForm.Close()
        End Try

        ' Stays False when no rows are returned, and is False when any step throws an exception.
        Return result


    End Function

    ''' <summary>
    ''' Inserts measurement locations for a segment only when none of the given asset type exist.
    ''' New rows are built in a clone of the segment's dataset from the asset type's field list, and
    ''' an exception ends the method without being reported to the caller.
    ''' </summary>
    Private Sub createSegmentMeasLocationDataset(ByVal segment_site As String, ByVal segment_uuid As String,
                                             ByVal belmemex_asset_type_id As String)
        Dim selectedRows As DataRow()
        Try
            Dim segmentMeasLocationDs As DataSet = PdO.getSegmentMeasLocation(segment_uuid)
            ' The type id is matched as a quoted string, so type "3" gives the filter
            ' belmemex_as_type_id='3'.
            selectedRows = segmentMeasLocationDs.Tables(0).Select("belmemex_as_type_id='" & belmemex_asset_type_id & "'")
            If selectedRows.Length = 0 Then
                Dim measLocationDs As DataSet = PdO.getMeasLocationFieldsByBelmemexAssetType(belmemex_asset_type_id)
                ' Clone copies the table schema without rows, so only the newly built rows are
                ' sent to createSegmentMeasLocation.
                Dim exportMeasLocationDs As DataSet = segmentMeasLocationDs.Clone
                ' One UTC timestamp is taken before the loop, so every inserted row gets the same
                ' gmt_last_updated.
                Dim dt As Date = Now.ToUniversalTime
                Dim gmt_date As String = Global.belmemex.util.General.convertTestDateTimeStandardFormat(dt, 0)

                For Each currentRow As DataRow In measLocationDs.Tables(0).Rows
                    Dim template As DataRow = exportMeasLocationDs.Tables(0).NewRow

                    ' Each location gets a fresh GUID, so repeated rebuilds never reuse earlier
                    ' UUIDs.
                    template("UUID") = Guid.NewGuid.ToString
                    template("belmemex_as_type_id") = belmemex_asset_type_id
                    template("ml_db_site") = currentRow("ml_db_site")
                    template("ml_db_id") = currentRow("ml_db_id")
                    template("ml_type_code") = currentRow("ml_type_code")

                    template("segment_uuid") = segment_uuid
                    ' The template's belmemex_ml_name becomes the user-visible tag, and the ids
                    ' are carried into the lc_ columns.
                    template("user_tag_ident") = currentRow("belmemex_ml_name")
                    template("lc_belmemex_mloc_id") = currentRow("belmemex_mloc_id")
                    template("lc_belmemex_as_sect_id") = currentRow("belmemex_as_sect_id")
                    template("gmt_last_updated") = gmt_date
                    template("last_upd_db_site") = segment_site
                    template("last_upd_db_id") = "0"
                    template("rstat_type_code") = 1
                    template("lc_ispending") = "0"
                    exportMeasLocationDs.Tables(0).Rows.Add(template)
                Next
                PdO.createSegmentMeasLocation(exportMeasLocationDs)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Records one history row holding the channel's SCM and corrections dataset serialized with
    ''' GetXml, tagged with the EAM, the active agent and the segment; an empty statuses dataset is
    ''' passed along, and exceptions are dropped.
    ''' </summary>
    Private Sub addEAMConfigurationHistory(ByVal eam_uuid As String, ByVal channel_uuid As String, ByVal segment_uuid As String)
        Try
            Dim updates As New DataSet
            Dim statuses As New DataSet
            Dim eamTemplateRow As DataRow
            Dim scmCorrectionsDataset As New DataSet
            scmCorrectionsDataset = PdO.getChannelSCMAndCorrectionsConfigDatasetByChannel(channel_uuid)
            updates = PdO.getEAMConfigurationHistoryTemplate
            eamTemplateRow = updates.Tables(0).NewRow
            eamTemplateRow("eam_uuid") = eam_uuid
            eamTemplateRow("agent_uuid") = UI.activeSelection.Agent.agent_uuid
            eamTemplateRow("segment_uuid") = segment_uuid
            eamTemplateRow("data_value") = scmCorrectionsDataset.GetXml()

            updates.Tables(0).Rows.Add(eamTemplateRow)

            PdO.createEAMConfigurationHistory(updates, statuses)


        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Deletes every channel on the segment and its messages one at a time. It returns True only if
    ''' the whole loop finishes without an exception, and a segment with no channels also gives
    ''' True.
    ''' </summary>
    Private Function removeChannelViaSegment(ByVal segment_uuid As String) As Boolean
        Dim result As Boolean = False
        Dim currentChannelsDs As New DataSet

        Try

            currentChannelsDs = PdO.getChannelsOnSegment(segment_uuid)
            For Each currentRow As DataRow In currentChannelsDs.Tables(0).Rows
                Dim channelRemovalDs As New DataSet("delete_channel")
                Dim template As DataRow
                Dim channel_uuid As String = currentRow("channel_uuid").ToString.Trim
                ' Each channel gets its own delete_channel dataset with a single
                ' q_belmemex_channel table holding only a UUID column and one row.
                channelRemovalDs.Tables.Add("q_belmemex_channel")
                channelRemovalDs.Tables(0).Columns.Add("UUID")
                template = channelRemovalDs.Tables(0).NewRow
                template("UUID") = channel_uuid
                channelRemovalDs.Tables(0).Rows.Add(template)
                ' AcceptChanges moves the new row from Added to Unchanged before the dataset is
                ' passed to removeChannel.
                channelRemovalDs.AcceptChanges()
                PdO.removeChannel(channelRemovalDs)
                PdO.removeMsgByChannel(channel_uuid)
            Next
            result = True


        Catch ex As Exception
            result = False
        End Try
        Return result

    End Function
    ''' <summary>
    ''' Compares stored SCM corrections with the EAM's current SCMs on serial number, physical type
    ''' and slot. It rebuilds the corrections when there are none or when the two sets differ, and
    ''' returns False without changes when they match. For example, with SCMs {A/1/0, B/1/1} and
    ''' corrections {A/1/0}, B has no match, so the corrections are removed and rebuilt.
    ''' </summary>
    Private Function SCMCorrectionChangeRoutine(ByVal eam_uuid As String) As Boolean
        Dim ds_scmCorrections As New DataSet
        Dim result As Boolean = True

        ds_scmCorrections = PdO.getSCMCorrections(, eam_uuid)
        If ds_scmCorrections.Tables(0).Rows.Count > 0 Then
            Dim ds_scmInfo As New DataSet
            Dim selectedRows As DataRow()

            ' Assumes the sets match until one of the two passes below finds an unmatched triple.
            result = False

            ds_scmInfo = PdO.getSCMInfoOnEAM(eam_uuid)
            For Each row As DataRow In ds_scmInfo.Tables(0).Rows
                ' The first pass finds SCMs that have no stored correction.
                selectedRows = ds_scmCorrections.Tables(0).Select("scm_serial_number='" & row("scm_serial_number") & "' and scm_physical_type='" & row("scm_physical_type") & "' and slot='" & row("slot") & "'")
                If selectedRows.Length = 0 Then
                    result = True
                    Exit For
                End If
            Next
            If Not result Then
                ' The second pass finds corrections whose SCM is no longer on the EAM, which the
                ' first pass cannot detect.
                For Each row As DataRow In ds_scmCorrections.Tables(0).Rows
                    selectedRows = ds_scmInfo.Tables(0).Select("scm_serial_number='" & row("scm_serial_number") & "' and scm_physical_type='" & row("scm_physical_type") & "' and slot='" & row("slot") & "'")
                    If selectedRows.Length = 0 Then
                        result = True
                        Exit For
                    End If
                Next
            End If
            If result Then
                PdO.removeSCMCorrections(ds_scmCorrections)
            End If
        End If
        ' Also reached with result still True when the EAM had no corrections, so the corrections
        ' are built from scratch.
        If result Then
            ds_scmCorrections = New DataSet
            ds_scmCorrections = buildSCMCorrectionInfo(eam_uuid)

            ' After a rebuild, the return value is whatever createSCMCorrectionInfo reports.
            result = PdO.createSCMCorrectionInfo(ds_scmCorrections)

        End If

        Return result
    End Function

    ''' <summary>
    ''' Returns the trimmed value, falling back to the default when the column is missing, DBNull or
    ''' whitespace-only; "  2 " gives "2", and "   " gives the default.
    ''' </summary>
    Private Function getColumnValOrDefault(ByVal current_row As DataRow, ByVal column_name As String, ByVal default_value As String) As String
        Dim result As String = default_value
        Try
            If current_row.Table.Columns.Contains(column_name) Then
                If Not current_row(column_name) Is DBNull.Value Then
                    If current_row(column_name).ToString.Trim <> "" Then
                        result = current_row(column_name).ToString.Trim
                    End If
                End If
            End If
        Catch ex As Exception
            result = default_value
        End Try
        Return result
    End Function

End Class

End Namespace
