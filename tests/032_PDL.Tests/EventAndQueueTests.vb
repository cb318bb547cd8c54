''' <summary>
''' The event and time-series queue tables the data layer writes and reads back through its own
''' methods: an asset's events (createAssetEvent, getAssetEventList, removeAssetEvent), a site's
''' events (createSiteEvent, getSiteEventList, removeSiteEvent), an asset's prior severity rank
''' (createTimeSeriesPriorSeverityRank, getTimeSeriesPriorSeverityRank, removeTimeSeriesPriorSeverityRank)
''' and the time-series upload queue (getTimeSeriesUploadQueue, getNextTimeSeriesUploadQueue,
''' removeTimeSeriesUploadQueue), and an agent's time-zone setting (getTZInfo, editTZInfo: stored
''' encrypted, read back plain), and a schedule configuration item put on a segment schedule
''' configuration (createSchedConfigItemsOnSgSchedConfig), and the channel test setup of a test
''' event (createTestEventChannelTestSetup, getBelmeMexTestEventChannelTestSetup,
''' editBelmeMexTestEventChannelTestSetup).
''' </summary>
<Collection("pdl")>
Public Class EventAndQueueTests
    ''' <summary>
    ''' The shared fixture of the "pdl" collection. Each test keys its rows by newly made GUIDs, so
    ''' counts filtered by those keys see only that test's rows.
    ''' </summary>
    Private ReadOnly _f As PdlFixture

    Public Sub New(ByVal f As PdlFixture)
        _f = f
    End Sub

    <Fact>
    Public Sub AssetEvents_AreStoredTheLastOneReadAndRemoved()
        Dim asset_uuid As String = Guid.NewGuid().ToString().ToUpper()
        Dim event_type As String = Guid.NewGuid().ToString().ToUpper()
        ' Two events of one type for one asset, a day apart. The last-only read below must then
        ' pick the 2 March 10:00 row over the 1 March one.
        For Each created As String In {"2024-03-01 10:00:00", "2024-03-02 10:00:00"}
            ' A fresh template is taken on each pass, so each create call carries exactly one new
            ' row.
            Dim template As DataSet = _f.Pdl.getAssetEventTemplate()
            Dim row As DataRow = template.Tables(0).NewRow
            row("asset_uuid") = asset_uuid
            row("event_type_uuid") = event_type
            row("gmt_created") = created
            template.Tables(0).Rows.Add(row)
            Assert.True(_f.Pdl.createAssetEvent(template, New DataSet))
        Next

        ' With no event type and no last flag, both rows of the asset come back.
        Dim events As DataSet = _f.Pdl.getAssetEventList("", asset_uuid)
        Assert.Equal(2, events.Tables("q_belmemex_asset_event_list").Rows.Count)
        ' With the event type and True, one row is expected: the newest by gmt_created, 2 March
        ' 10:00.
        Dim last As DataSet = _f.Pdl.getAssetEventList("", asset_uuid, event_type, True)
        Assert.Equal(New Date(2024, 3, 2, 10, 0, 0), CDate(last.Tables(0).Rows(0)("gmt_created")))

        ' The DataSet just read is handed back whole to remove that row. The count afterwards is
        ' one, the 1 March event.
        Assert.True(_f.Pdl.removeAssetEvent(last))
        Assert.Equal(1, CInt(_f.Scalar("SELECT count(*) FROM asset_event WHERE asset_uuid = '" & asset_uuid & "'")))
    End Sub

    <Fact>
    Public Sub SiteEvents_AreStoredTheLastOneReadAndRemoved()
        Dim site_uuid As String = Guid.NewGuid().ToString().ToUpper()
        ' Each site event gets its own random type. The last-only read with an empty type must
        ' therefore choose across types by gmt_created: 5 April over 1 April.
        For Each created As String In {"2024-04-01 08:00:00", "2024-04-05 08:00:00"}
            Dim template As DataSet = _f.Pdl.getSiteEventTemplate()
            Dim row As DataRow = template.Tables(0).NewRow
            row("site_uuid") = site_uuid
            row("event_type_uuid") = Guid.NewGuid().ToString()
            row("gmt_created") = created
            template.Tables(0).Rows.Add(row)
            Assert.True(_f.Pdl.createSiteEvent(template, New DataSet))
        Next

        Dim last As DataSet = _f.Pdl.getSiteEventList("", site_uuid, "", True)
        Assert.Equal(New Date(2024, 4, 5, 8, 0, 0), CDate(last.Tables("q_belmemex_site_event_list").Rows(0)("gmt_created")))

        Assert.True(_f.Pdl.removeSiteEvent(last))
        ' Once the 5 April row is removed, the unfiltered list must hold exactly one row, which
        ' Single enforces, dated 1 April.
        Dim left As DataSet = _f.Pdl.getSiteEventList("", site_uuid)
        Assert.Equal(New Date(2024, 4, 1, 8, 0, 0), CDate(left.Tables(0).Rows.Cast(Of DataRow).Single()("gmt_created")))
    End Sub

    <Fact>
    Public Sub PriorSeverityRankOfAnAsset_IsStoredReadAndRemoved()
        Dim asset_uuid As String = Guid.NewGuid().ToString().ToUpper()
        ' A hand-built one-row table: this asset with severity rank 3.
        Dim ds As New DataSet
        Dim table As DataTable = ds.Tables.Add("rank")
        table.Columns.Add("asset_uuid")
        table.Columns.Add("severity_rank", GetType(Integer))
        table.Rows.Add(asset_uuid, 3)
        Assert.True(_f.Pdl.createTimeSeriesPriorSeverityRank(ds))

        Dim read As DataSet = _f.Pdl.getTimeSeriesPriorSeverityRank(asset_uuid)
        Assert.Equal(3, CInt(read.Tables("q_belmemex_time_series_prior_severity_rank").Rows(0)("severity_rank")))

        ' The remove is keyed by asset UUID alone, and no row for that asset may be left.
        Assert.True(_f.Pdl.removeTimeSeriesPriorSeverityRank(asset_uuid))
        Assert.Equal(0, CInt(_f.Scalar("SELECT count(*) FROM time_series_prior_severity_rank WHERE asset_uuid = '" & asset_uuid & "'")))
    End Sub

    <Fact>
    Public Sub UploadQueueEntry_IsFoundAndRemoved()
        Dim asset_uuid As String = Guid.NewGuid().ToString().ToUpper()
        ' Both queue rows share the asset and the event time and differ only in test type. The
        ' lookup for type 14 must therefore return one row, and type 15 is what remains after the
        ' remove.
        _f.Exec("INSERT INTO time_series_upload_queue (asset_UUID, gmt_event, test_type_id) VALUES ('" & asset_uuid & "', '2024-06-07 01:02:03', 14)")
        _f.Exec("INSERT INTO time_series_upload_queue (asset_UUID, gmt_event, test_type_id) VALUES ('" & asset_uuid & "', '2024-06-07 01:02:03', 15)")

        Dim entry As DataSet = _f.Pdl.getTimeSeriesUploadQueue(asset_uuid, "2024-06-07 01:02:03", "14")
        Assert.Equal(1, entry.Tables("q_belmemex_time_series_upload_queue").Rows.Count)

        Assert.True(_f.Pdl.removeTimeSeriesUploadQueue(entry))
        Assert.Equal(15, CInt(_f.Scalar("SELECT test_type_id FROM time_series_upload_queue WHERE asset_UUID = '" & asset_uuid & "'")))
    End Sub
    <Fact>
    Public Sub TimeZoneOfAnAgent_IsStoredEncryptedAndReadBackPlain()
        Dim agent_uuid As String = Guid.NewGuid().ToString().ToUpper()
        ' Only the agent key is inserted, so getTZInfo has a row to edit while data_value starts
        ' empty.
        _f.Exec("INSERT INTO tz_info (agent_uuid) VALUES ('" & agent_uuid & "')")

        Dim tz As DataSet = _f.Pdl.getTZInfo(agent_uuid)
        ' The row is picked by agent rather than by position in the table.
        Dim row As DataRow = tz.Tables(0).Select("agent_uuid='" & agent_uuid & "'")(0)
        row("data_value") = "<TimeZone><tzName>W. Europe Standard Time</tzName></TimeZone>"
        Assert.True(_f.Pdl.editTZInfo(agent_uuid, tz))
        ' Here the stored column is only checked to be not null. The read-back below must give
        ' exactly the XML that was written.
        Assert.False(_f.Scalar("SELECT data_value FROM tz_info WHERE agent_uuid = '" & agent_uuid & "'") Is DBNull.Value)

        Dim read As DataSet = _f.Pdl.getTZInfo(agent_uuid)
        Assert.Equal("<TimeZone><tzName>W. Europe Standard Time</tzName></TimeZone>", CStr(read.Tables("tz_info").Select("agent_uuid='" & agent_uuid & "'")(0)("data_value")))
    End Sub

    <Fact>
    Public Sub ScheduleConfigItemOnASegmentScheduleConfig_IsStored()
        Dim ds As New DataSet
        Dim table As DataTable = ds.Tables.Add("sg_sched_config_items_on_sg_sched_config")
        table.Columns.Add("sg_sched_config_id", GetType(Integer))
        table.Columns.Add("as_sched_config_item_id", GetType(Integer))
        table.Columns.Add("gmt_next_scheduled", GetType(Date))
        ' Configuration 8101 with item 44, next run 2 January 2025 03:00. It is read back by both
        ' ids.
        table.Rows.Add(8101, 44, New Date(2025, 1, 2, 3, 0, 0))
        Assert.True(_f.Pdl.createSchedConfigItemsOnSgSchedConfig(ds, New DataSet, "S300"))

        Assert.Equal(New Date(2025, 1, 2, 3, 0, 0), CDate(_f.Scalar("SELECT gmt_next_scheduled FROM sg_sched_config_items_on_sg_sched_config WHERE sg_sched_config_id = 8101 AND as_sched_config_item_id = 44")))
    End Sub

    <Fact>
    Public Sub ChannelTestSetupOfATestEvent_IsStoredReadAndEdited()
        ' The site row S725 comes first; the create call below is given this site code.
        _f.Exec("INSERT INTO site (site_code, enterprise_id, site_id, user_tag_ident, rstat_type_code) VALUES ('S725', 7, 725, 'Plant 725', 1)")
        Dim asset_uuid As String = Guid.NewGuid().ToString().ToUpper()
        Dim test_event_uuid As String = Guid.NewGuid().ToString().ToUpper()
        ' As 019 fills its test's channel setup row (EmaxCalculations: the setup's XML in data_value).
        Dim template As New DataSet
        ' Every column is added without a type, so the ids 1 and 14 and the XML all sit in the row
        ' as strings.
        Dim table As DataTable = template.Tables.Add("belmemex_test_event_channel_test_setup")
        For Each column As String In {"test_event_UUID", "asset_uuid", "gmt_event", "belmemex_as_sect_id", "test_type_id", "data_value"}
            table.Columns.Add(column)
        Next
        Dim row As DataRow = template.Tables(0).NewRow
        row("test_event_UUID") = test_event_uuid
        row("asset_uuid") = asset_uuid
        row("gmt_event") = "2024-07-08 09:10:11"
        row("belmemex_as_sect_id") = 1
        row("test_type_id") = 14
        row("data_value") = "<SCM><Voltage>480</Voltage></SCM>"
        template.Tables(0).Rows.Add(row)
        Assert.True(_f.Pdl.createTestEventChannelTestSetup(template, New DataSet, "S725"))

        ' The first read is by test event UUID with an empty first argument. The later read passes
        ' the asset UUID alone and must find the single edited row.
        Dim setup As DataSet = _f.Pdl.getBelmeMexTestEventChannelTestSetup("", test_event_uuid)
        Assert.Equal("<SCM><Voltage>480</Voltage></SCM>", CStr(setup.Tables(0).Rows(0)("data_value")))

        ' The edit goes through the DataSet just read, changing the voltage from 480 to 460.
        setup.Tables(0).Rows(0)("data_value") = "<SCM><Voltage>460</Voltage></SCM>"
        Assert.True(_f.Pdl.editBelmeMexTestEventChannelTestSetup(setup))
        Dim edited As DataSet = _f.Pdl.getBelmeMexTestEventChannelTestSetup(asset_uuid)
        Assert.Equal("<SCM><Voltage>460</Voltage></SCM>", CStr(edited.Tables(0).Rows.Cast(Of DataRow).Single()("data_value")))
    End Sub
End Class
