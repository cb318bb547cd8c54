''' <summary>
''' The test events of an asset (getTestEventEntry, clsDBTestQrys.q_belmemex_test_event) with and
''' without the events an EAC task has queued.
''' </summary>
<Collection("pdl")>
Public Class TestEventTests
    ''' <summary>
    ''' The shared collection fixture means other tests' events share these tables, so rows are told
    ''' apart by this test's asset key.
    ''' </summary>
    Private ReadOnly _f As PdlFixture

    Public Sub New(ByVal f As PdlFixture)
        _f = f
    End Sub

    <Fact>
    Public Sub TestEventEntry_OfAnAssetWithAQueuedEvent_LeavesItOutOnlyWhenAsked()
        Dim asset_uuid As String = Guid.NewGuid().ToString().ToUpper()
        Dim queued_uuid As String = Guid.NewGuid().ToString().ToUpper()
        Dim other_uuid As String = Guid.NewGuid().ToString().ToUpper()
        ' The event that gets queued is a day older than the other event.
        _f.Exec("INSERT INTO belmemex_test_event (asset_UUID, gmt_event, test_type_id, belmemex_as_sect_id, belmemex_tech_class_id, UUID) VALUES ('" & asset_uuid & "', '2024-04-01 10:00:00', 1, 1, 2, '" & queued_uuid & "')")
        _f.Exec("INSERT INTO belmemex_test_event (asset_UUID, gmt_event, test_type_id, belmemex_as_sect_id, belmemex_tech_class_id, UUID) VALUES ('" & asset_uuid & "', '2024-04-02 10:00:00', 1, 1, 2, '" & other_uuid & "')")
        ' The queue row points at the first event by its UUID, with a fresh task key.
        _f.Exec("INSERT INTO eac_task_queue (task_uuid, test_event_uuid) VALUES ('" & Guid.NewGuid().ToString().ToUpper() & "', '" & queued_uuid & "')")

        Dim all_events As DataSet = _f.Pdl.getTestEventEntry(asset_uuid)
        ' The named argument asks the entry to leave out events that are in the EAC task queue.
        Dim not_queued As DataSet = _f.Pdl.getTestEventEntry(asset_uuid, not_in_eac_task_queue:=True)

        ' The expected order puts the later event first.
        Assert.Equal({other_uuid, queued_uuid}, all_events.Tables(0).Rows.Cast(Of DataRow).Select(Function(r) r("UUID").ToString().ToUpper()))
        Assert.Equal({other_uuid}, not_queued.Tables(0).Rows.Cast(Of DataRow).Select(Function(r) r("UUID").ToString().ToUpper()))
    End Sub
End Class
