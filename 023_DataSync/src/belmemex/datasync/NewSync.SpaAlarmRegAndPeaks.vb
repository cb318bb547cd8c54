' Synchronizes one asset's rows from a source store to a destination store, both reached through
' late-bound pdo objects, and adds helpers that remove an asset, decide whether it counts as
' deleted and repoint its segment to a "New Assets" folder. Both sync routines read the same asset
' from each side, match rows by ordering_seq and build batches in empty clones of the source
' schema. Rows missing on the destination are inserted and rows with a newer gmt_last_updated are
' edited. Only the alarm register routine also deletes destination rows that the source lacks.
' Application.DoEvents is called inside every copy loop so the UI keeps pumping messages during
' long runs.
Imports belmemex.util
Imports belmemex.pdo
Imports System.Data.SqlClient

Namespace belmemex.datasync
    Partial Public Class NewSync


#Region "5S"


#Region "Tables"

        ''' <summary>
        ''' Runs three passes in fixed order: insert, then update, then delete. Each pass compares
        ''' the two snapshots read at the start, so rows inserted by the first pass are not seen
        ''' again by the later passes.
        ''' </summary>
        Public Sub downSyncSpaAlarmReg(ByRef src_pdo As Object, ByRef dest_pdo As Object, ByVal asset_org_site As String, ByVal asset_uuid As String, Optional ByVal is_upload As Boolean = False)
            Dim src_dsSpaAlarmReg As DataSet = New DataSet
            Dim dest_dsSpaAlarmReg As DataSet = New DataSet
            Dim dsSpaAlarmReg As DataSet = New DataSet

            Dim update_dsSpaAlarmReg As DataSet = New DataSet
            Dim delete_dsSpaAlarmReg As DataSet = New DataSet

            ' Both reads use the same site and uuid, and every later step assumes each result has
            ' a Tables(0).
            src_dsSpaAlarmReg = src_pdo.getSpaAlarmRegTableByAssetID(asset_org_site, asset_uuid)
            dest_dsSpaAlarmReg = dest_pdo.getSpaAlarmRegTableByAssetID(asset_org_site, asset_uuid)


            ' Clone copies only the schema, so the three batches start empty but share the
            ' source's column set, which every copy loop below indexes by name.
            dsSpaAlarmReg = src_dsSpaAlarmReg.Clone
            update_dsSpaAlarmReg = src_dsSpaAlarmReg.Clone
            delete_dsSpaAlarmReg = src_dsSpaAlarmReg.Clone

            Dim dr As DataRow
            Dim new_dr As DataRow
            Dim dr_spa_alarm_reg As DataRow()
            Dim column As String

            ' An empty destination makes every source row an insert, so this branch skips the
            ' per-row Select lookups that would all come back empty.
            If dest_dsSpaAlarmReg.Tables(0).Rows.Count > 0 Then
                For Each source_dr As DataRow In src_dsSpaAlarmReg.Tables(0).Rows
                    ' The ordering_seq value is concatenated into the filter unquoted, so it is
                    ' compared as a numeric literal.
                    dr_spa_alarm_reg = dest_dsSpaAlarmReg.Tables(0).Select("ordering_seq = " & source_dr("ordering_seq"))
                    If dr_spa_alarm_reg.Length = 0 Then
                        new_dr = dsSpaAlarmReg.Tables(0).NewRow
                        For i As Integer = 0 To dsSpaAlarmReg.Tables(0).Columns.Count - 1
                            column = dsSpaAlarmReg.Tables(0).Columns(i).ColumnName
                            new_dr(column) = source_dr(column)
                            Application.DoEvents()
                        Next
                        dsSpaAlarmReg.Tables(0).Rows.Add(new_dr)
                        Application.DoEvents()
                    End If
                    Application.DoEvents()
                Next
            Else
                For Each source_dr As DataRow In src_dsSpaAlarmReg.Tables(0).Rows
                    new_dr = dsSpaAlarmReg.Tables(0).NewRow
                    For i As Integer = 0 To dsSpaAlarmReg.Tables(0).Columns.Count - 1
                        column = dsSpaAlarmReg.Tables(0).Columns(i).ColumnName
                        new_dr(column) = source_dr(column)
                        Application.DoEvents()
                    Next
                    dsSpaAlarmReg.Tables(0).Rows.Add(new_dr)
                    Application.DoEvents()
                Next
            End If

            ' The batch goes through downSyncMissingSitesFromTable, keyed on last_upd_db_site,
            ' before transferSpaAlarmReg writes it to the destination.
            If dsSpaAlarmReg.Tables(0).Rows.Count > 0 Then
                downSyncMissingSitesFromTable(dsSpaAlarmReg, "last_upd_db_site")
                Me.transferSpaAlarmReg(dest_pdo, dsSpaAlarmReg)
            End If

            ' Only rows present on both sides can be updated. Rows inserted above came from source
            ' rows with no destination match, so they never reach this branch.
            For Each dr In src_dsSpaAlarmReg.Tables(0).Rows
                dr_spa_alarm_reg = dest_dsSpaAlarmReg.Tables(0).Select("ordering_seq = " & dr("ordering_seq"))
                If dr_spa_alarm_reg.Length > 0 Then
                    ' A source stamp of 10:05 against a destination stamp of 10:00 is always
                    ' copied. With is_upload True, a source stamp of 09:55 against 10:00 is copied
                    ' too, because any difference counts. VB's Or and And evaluate both operands.
                    If (dr("gmt_last_updated") > dr_spa_alarm_reg(0)("gmt_last_updated")) Or ((Not (dr("gmt_last_updated") = dr_spa_alarm_reg(0)("gmt_last_updated"))) And is_upload) Then
                        new_dr = update_dsSpaAlarmReg.Tables(0).NewRow
                        For i As Integer = 0 To dsSpaAlarmReg.Tables(0).Columns.Count - 1
                            column = dsSpaAlarmReg.Tables(0).Columns(i).ColumnName
                            new_dr(column) = dr(column)
                            Application.DoEvents()
                        Next
                        update_dsSpaAlarmReg.Tables(0).Rows.Add(new_dr)
                    End If
                End If
            Next
            Application.DoEvents()

            If update_dsSpaAlarmReg.Tables(0).Rows.Count > 0 Then
                update_dsSpaAlarmReg.DataSetName = "update_spa_alarm_reg"
                ' _updateLastGMTUpdated is a class-level setting that is passed through unchanged.
                ' The DataSetName labels the batch for the destination.
                dest_pdo.editSpaAlarmReg(update_dsSpaAlarmReg, _updateLastGMTUpdated)
            End If

            Dim should_add_to_delete_list As Boolean
            ' Walks destination rows, not source rows. A row is deleted only when the source has
            ' no matching ordering_seq and the row is not pending.
            For Each dr_src As DataRow In dest_dsSpaAlarmReg.Tables(0).Rows
                dr_spa_alarm_reg = src_dsSpaAlarmReg.Tables(0).Select("ordering_seq = " & dr_src("ordering_seq"))
                should_add_to_delete_list = False
                ' A null lc_isPending counts the same as 0. For example, an unmatched row with
                ' lc_isPending 1 is kept, and one with 0 or null is queued for deletion.
                If dr_src("lc_isPending") Is DBNull.Value Then
                    should_add_to_delete_list = True
                Else
                    If dr_src("lc_isPending") = 0 Then
                        should_add_to_delete_list = True
                    End If
                End If

                If (dr_spa_alarm_reg.Length = 0) And (should_add_to_delete_list = True) Then
                    new_dr = delete_dsSpaAlarmReg.Tables(0).NewRow
                    ' Columns are taken from the source schema, so each destination row must
                    ' expose every source column name or the indexer throws.
                    For i As Integer = 0 To dsSpaAlarmReg.Tables(0).Columns.Count - 1
                        column = dsSpaAlarmReg.Tables(0).Columns(i).ColumnName
                        new_dr(column) = dr_src(column)
                        Application.DoEvents()
                    Next
                    delete_dsSpaAlarmReg.Tables(0).Rows.Add(new_dr)
                End If
            Next

            If delete_dsSpaAlarmReg.Tables(0).Rows.Count > 0 Then
                delete_dsSpaAlarmReg.DataSetName = "delete_spa_alarm_reg"
                ' The table is renamed before the call, presumably because removeSpaAlarmReg looks
                ' the table up under this name.
                delete_dsSpaAlarmReg.Tables(0).TableName = "q_belmemex_spa_alarm_reg"
                dest_pdo.removeSpaAlarmReg(delete_dsSpaAlarmReg)
            End If

            Application.DoEvents()

        End Sub

#End Region

#Region "Spa Peak"

        ''' <summary>
        ''' Follows the insert and update passes of downSyncSpaAlarmReg, limited to one gmt_event,
        ''' with no delete pass. update_last_gmt_updated reaches createSpaPeak only, and editSpaPeak
        ''' is called without it.
        ''' </summary>
        Public Sub syncAssetTestSpaPeak(ByRef src_pdo As Object, ByRef dest_pdo As Object, ByVal asset_org_site As String, ByVal asset_uuid As String, ByVal gmt_event As String, Optional ByVal update_last_gmt_updated As Boolean = True)
            Dim local_ds As New DataSet
            Dim local_temp_ds As New DataSet
            Dim sync_ds As New DataSet
            Dim sync_update_ds As New DataSet
            Dim new_dr As DataRow
            Dim column As String

            ' The two skipped optional arguments keep their defaults, so both sides are filtered
            ' only by site, uuid and gmt_event.
            local_ds = src_pdo.getBelmeMexSpaPeakTable(asset_org_site, asset_uuid, , , gmt_event)
            local_temp_ds = dest_pdo.getBelmeMexSpaPeakTable(asset_org_site, asset_uuid, , , gmt_event)

            sync_ds = local_ds.Clone
            sync_update_ds = local_ds.Clone

            ' When the destination has no rows for this event, every source row is copied without
            ' lookups.
            If local_temp_ds.Tables(0).Rows.Count > 0 Then
                For Each local_dr As DataRow In local_ds.Tables(0).Rows
                    Dim temp_dr As DataRow() = local_temp_ds.Tables(0).Select("ordering_seq = " & local_dr("ordering_seq"))


                    If temp_dr.Length = 0 Then
                        new_dr = sync_ds.Tables(0).NewRow
                        For di As Integer = 0 To sync_ds.Tables(0).Columns.Count - 1
                            column = sync_ds.Tables(0).Columns(di).ColumnName
                            new_dr(column) = local_dr(column)
                            Application.DoEvents()
                        Next
                        sync_ds.Tables(0).Rows.Add(new_dr)
                    End If
                    Application.DoEvents()
                Next
            Else
                For Each local_dr As DataRow In local_ds.Tables(0).Rows
                    new_dr = sync_ds.Tables(0).NewRow
                    For di As Integer = 0 To sync_ds.Tables(0).Columns.Count - 1
                        column = sync_ds.Tables(0).Columns(di).ColumnName
                        new_dr(column) = local_dr(column)
                        Application.DoEvents()
                    Next
                    sync_ds.Tables(0).Rows.Add(new_dr)
                Next
                Application.DoEvents()
            End If

            ' When nothing is missing, the downSyncMissingSitesFromTable step, the table rename
            ' and the create call are all skipped.
            If sync_ds.Tables(0).Rows.Count > 0 Then
                downSyncMissingSitesFromTable(sync_ds, "last_upd_db_site")
                ' The destination expects the table under this name. If the source table is not
                ' called q_belmemex_spa_peak_table, the lookup yields Nothing and this line throws.
                sync_ds.Tables("q_belmemex_spa_peak_table").TableName = "q_belmemex_spa_peak"
                dest_pdo.createSpaPeak(sync_ds, , update_last_gmt_updated)
            End If

            For Each local_dr As DataRow In local_ds.Tables(0).Rows
                Dim temp_dr As DataRow() = local_temp_ds.Tables(0).Select("ordering_seq = " & local_dr("ordering_seq"))


                If temp_dr.Length > 0 Then
                    ' Only a strictly newer source stamp triggers an edit. Unlike the alarm
                    ' register routine, there is no upload mode, so 10:00 against 10:05 or an
                    ' equal stamp leaves the destination row unchanged.
                    If local_dr("gmt_last_updated") > temp_dr(0)("gmt_last_updated") Then
                        new_dr = sync_update_ds.Tables(0).NewRow
                        ' sync_ds and sync_update_ds are both clones of local_ds, so this column
                        ' list matches the update batch even after the table rename above.
                        For di = 0 To sync_ds.Tables(0).Columns.Count - 1
                            column = sync_ds.Tables(0).Columns(di).ColumnName
                            new_dr(column) = local_dr(column)
                            Application.DoEvents()
                        Next
                        sync_update_ds.Tables(0).Rows.Add(new_dr)
                    End If
                End If
                Application.DoEvents()
            Next

            If sync_update_ds.Tables(0).Rows.Count > 0 Then
                dest_pdo.editSpaPeak(sync_update_ds)
            End If
            Application.DoEvents()
        End Sub

#End Region

        ''' <summary>
        ''' Any exception from removeAsset becomes False, so callers get a plain success flag and
        ''' cannot tell a failure from a False result.
        ''' </summary>
        Public Function clearAsset(ByRef pdo_ref As Object, ByVal asset_org_site As String, ByVal asset_uuid As String) As Boolean
            Try
                Return pdo_ref.removeAsset(asset_org_site, asset_uuid)
            Catch ex As Exception
                Return False
            End Try

        End Function


        Protected Function isDeletedAsset(ByRef pdo_ref As Object, ByVal asset_org_site As String, ByVal asset_uuid As String) As Boolean
            ' Starts from True and returns True only when both checks below fail to clear it.
            Dim rtn As Boolean = True

            ' Counts by uuid alone, passing an empty site. Any match in pdo_ref means the asset
            ' still exists.
            If pdo_ref.getAssetCount("", asset_uuid) > 0 Then
                rtn = False
            End If

            ' This check always reads _localPDO, whatever pdo_ref was passed. It expects at least
            ' one row in the "asset" table, because Rows(0) throws on an empty result.
            Dim ds As DataSet = _localPDO.getAssetsList("", asset_uuid)
            If ds.Tables("asset").Rows(0)("lc_isPending") = 1 Then
                rtn = False
            End If

            Return rtn
        End Function

        ''' <summary>
        ''' Changes segment_ds in place. Only the first asset_on_segment row is read and rewritten,
        ''' and only when a destination folder is found or created.
        ''' </summary>
        Protected Sub moveToNewAssetFolder(ByRef src_pdo As Object, ByRef dest_pdo As Object, ByRef segment_ds As DataSet)
            If Not General.isValidDatatable(segment_ds, "asset_on_segment") Then
                Exit Sub
            End If

            Dim src_sg_uuid As String = segment_ds.Tables("asset_on_segment").Rows(0)("segment_uuid").ToString
            Dim src_segment_ds As DataSet = src_pdo.getSegment(src_sg_uuid)
            Dim src_site As String = ""
            ' If the source segment is not found, src_site stays empty and the destination lookup
            ' below runs with an empty site.
            If src_segment_ds.Tables(0).Rows.Count > 0 Then
                src_site = src_segment_ds.Tables(0).Rows(0)("segment_site")
            End If
            Dim valid_site As Boolean = True
            Dim dest_segment_ds As DataSet = dest_pdo.getSegmentBySegmentType(src_site, "4")
            Dim _virtualSegments As New DataSet
            ' Exactly one type "4" segment is reused. Zero matches or several matches both lead to
            ' creating a new folder.
            If dest_segment_ds.Tables(0).Rows.Count = 1 Then
                src_site = dest_segment_ds.Tables(0).Rows(0)("segment_site")
                src_sg_uuid = dest_segment_ds.Tables(0).Rows(0)("segment_uuid").ToString
            Else
                Dim ref_ds As DataSet = dest_pdo.getSegmentTemplate
                ' The value returned here becomes segment_uuid in the segment_children row, which
                ' gets ordering_seq 1 from i.
                Dim _newSegmentUuid As String = Me.getSiteVirtualSegment(dest_pdo, src_site)
                Dim newReference_dr As DataRow
                Dim i As Integer = 1
                ' q_belmemex_sg_on_site table
                newReference_dr = ref_ds.Tables("q_belmemex_sg_on_site_tmp").NewRow
                newReference_dr("site_code") = src_site
                newReference_dr("rstat_type_code") = 1
                newReference_dr("lc_ispending") = 0
                ref_ds.Tables("q_belmemex_sg_on_site_tmp").Rows.Add(newReference_dr)

                ' q_belmemex_sg_tmp table
                newReference_dr = ref_ds.Tables("q_belmemex_sg_tmp").NewRow
                newReference_dr("user_tag_ident") = "New Assets"
                newReference_dr("name") = "New Assets"
                newReference_dr("is_virtual") = "0"
                ' New folders are always recorded against BELMEMEX_SITE.
                newReference_dr("sg_db_site") = BELMEMEX_SITE
                newReference_dr("sg_db_id") = "0"
                newReference_dr("sg_type_code") = "4"
                newReference_dr("segment_group_yn") = "n"
                newReference_dr("rstat_type_code") = "1"
                newReference_dr("lc_ispending") = "0"
                ref_ds.Tables("q_belmemex_sg_tmp").Rows.Add(newReference_dr)

                ' segment_children table
                newReference_dr = ref_ds.Tables("segment_children").NewRow
                newReference_dr("segment_uuid") = _newSegmentUuid
                newReference_dr("ordering_seq") = i
                newReference_dr("rstat_type_code") = "1"
                newReference_dr("lc_ispending") = "0"
                ref_ds.Tables("segment_children").Rows.Add(newReference_dr)

                ' On success the new segment's uuid is read from the first row of the "keys" table
                ' that createSegment fills in _virtualSegments.
                If dest_pdo.createSegment(ref_ds, _virtualSegments) Then
                    If General.isValidDatatable(_virtualSegments, "keys") Then
                        src_sg_uuid = _virtualSegments.Tables("keys").Rows(0)("value")
                    Else
                        valid_site = False
                    End If
                Else
                    valid_site = False
                End If
            End If

            ' Any failure leaves segment_ds as it was. src_site keeps the value read from the
            ' source segment when a new folder is created.
            If valid_site Then
                segment_ds.Tables("asset_on_segment").Rows(0)("segment_site") = src_site
                segment_ds.Tables("asset_on_segment").Rows(0)("segment_uuid") = src_sg_uuid
            End If


        End Sub

#End Region

    End Class
End Namespace
