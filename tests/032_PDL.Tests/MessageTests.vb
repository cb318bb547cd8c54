''' <summary>
''' Messages through the loaded data layer over the stand-in, as 043 (clsMsgUtil, FormCompose) does
''' it: getMsgTemplate, the message and asset-link rows, createAssetMsg (insert definition
''' NewDataSet: q_belmemex_msg_tmp -> messages, q_belmemex_asset_msg_tmp -> asset_msgs), the asset's
''' message list and getMsg, editMsg (update_message) and removeMsg.
''' </summary>
<Collection("pdl")>
Public Class MessageTests
    ''' <summary>
    ''' One PdlFixture is shared by every class of the "pdl" collection, so all tests write into the
    ''' same database and key their rows by fresh GUIDs.
    ''' </summary>
    Private ReadOnly _f As PdlFixture

    Public Sub New(ByVal f As PdlFixture)
        _f = f
    End Sub

    <Fact>
    Public Sub AssetMessageIsCreatedReadEditedAndRemoved()
        ' The data layer is loaded by reflection, so its calls are bound late through Object.
        Dim pdl As Object = _f.Pdl
        ' A fresh upper-case key keeps this asset's rows apart from those of other tests in the
        ' shared database.
        Dim asset_uuid As String = Guid.NewGuid().ToString().ToUpper()
        ' The site createAssetMsg stamps the message from, and the asset it is about.
        _f.Exec("INSERT INTO site (site_code, enterprise_id, site_id, user_tag_ident, rstat_type_code) VALUES ('S400', 7, 400, 'Plant 4', 1)")
        ' The asset belongs to site S400, the same site the message is created from.
        _f.Exec("INSERT INTO asset (UUID, as_type_code, as_db_site, as_db_id, asset_org_site, user_tag_ident, rstat_type_code) VALUES ('" & asset_uuid & "', 1, 'BELMEMEX', 1, 'S400', 'Pump 4', 1)")
        ' What the asset message list joins besides the schema's asset type and message class and type: the asset's place, the author.
        Dim agent_uuid As String = Guid.NewGuid().ToString().ToUpper()
        ' The segment key is random because the list only needs the asset to have a place row.
        _f.Exec("INSERT INTO asset_on_segment (asset_UUID, segment_uuid, gmt_installed, asset_org_site, segment_site, rstat_type_code) VALUES ('" & asset_uuid & "', '" & Guid.NewGuid().ToString() & "', '2024-01-01', 'S400', 'S400', 1)")
        _f.Exec("INSERT INTO agent (agent_uuid, name) VALUES ('" & agent_uuid & "', 'Ann')")
        _f.Exec("INSERT INTO belmemex_agent (agent_uuid, first_name, last_name) VALUES ('" & agent_uuid & "', 'Ann', 'Lee')")

        ' The template's empty tables give the columns that createAssetMsg reads when it writes
        ' the message and its asset link.
        Dim template As DataSet = pdl.getMsgTemplate("1", "1")
        Dim msg As DataRow = template.Tables("q_belmemex_msg_tmp").NewRow
        msg("msg_class_id") = 1
        msg("msg_type_id") = 1
        msg("data_value") = "Bearing noise at 3 kHz"
        msg("org_agent_site") = "S400"
        msg("agent_uuid") = agent_uuid
        msg("title") = "Inspection"
        msg("gmt_created") = "2024-02-01T10:00:00"
        msg("lc_ispending") = 0
        template.Tables("q_belmemex_msg_tmp").Rows.Add(msg)
        ' The link row carries no message key, because that key comes from the message row that is
        ' inserted with it.
        Dim link As DataRow = template.Tables("q_belmemex_asset_msg_tmp").NewRow
        link("asset_org_site") = "S400"
        link("asset_UUID") = asset_uuid
        link("rstat_type_code") = 1
        link("lc_ispending") = 0
        template.Tables("q_belmemex_asset_msg_tmp").Rows.Add(link)
        ' The second argument is left out, and S400 is the site the new rows are stamped with.
        Assert.True(pdl.createAssetMsg(template, , "S400"))

        ' Only the asset key is passed, so the list holds just this asset's message: exactly one
        ' row.
        Dim list As DataSet = pdl.getAssetMsgList(, , asset_uuid)
        Dim list_table As DataTable = list.Tables("q_belmemex_asset_msg_list")
        Assert.Equal(1, list_table.Rows.Count)
        Assert.Equal("Inspection", list_table.Rows(0)("title"))
        ' The message key is read from the list, since the test never sets it.
        Dim msg_uuid As String = list_table.Rows(0)("msg_UUID").ToString()

        ' The body travels encoded and comes back as written.
        Dim message As DataSet = pdl.getMsg(msg_uuid)
        Assert.Equal("Bearing noise at 3 kHz", message.Tables("q_belmemex_msg").Rows(0)("data_value"))
        ' The site handed to createAssetMsg comes back as the last updating site.
        Assert.Equal("S400", message.Tables("q_belmemex_msg").Rows(0)("last_upd_db_site"))

        message.Tables("q_belmemex_msg").Rows(0)("title") = "Inspection (checked)"
        Assert.True(pdl.editMsg(message, "S400"))
        ' The message is read again, so the check sees the stored title and not the edited row.
        Assert.Equal("Inspection (checked)", CType(pdl.getMsg(msg_uuid), DataSet).Tables("q_belmemex_msg").Rows(0)("title"))

        ' Both tables are counted directly, so the message and its asset link must both be gone.
        Assert.True(pdl.removeMsg(pdl.getMsg(msg_uuid)))
        Assert.Equal(0, CInt(_f.Scalar("SELECT COUNT(*) FROM messages WHERE UUID = '" & msg_uuid & "'")))
        Assert.Equal(0, CInt(_f.Scalar("SELECT COUNT(*) FROM asset_msgs WHERE asset_UUID = '" & asset_uuid & "'")))
    End Sub
    <Fact>
    Public Sub SegmentScheduleOfAScheduleMessage_IsReadWithItsDetailDecoded()
        ' The Message Center reads a segment schedule message's actions from schedule_detail (FormNotes.FillNotesContent).
        Dim segment_uuid As String = Guid.NewGuid().ToString()
        ' The detail is the text the schedule should give back unchanged.
        Dim detail As String = "<NewDataSet><actions><belmemex_tech_class_id>2</belmemex_tech_class_id><test_type_id>13</test_type_id></actions></NewDataSet>"
        ' The detail is stored as a binary literal of its ASCII bytes: "<" becomes 3C, and the
        ' dashes BitConverter puts between bytes are removed.
        _f.Exec("INSERT INTO sg_schedule (segment_UUID, user_tag_ident, gmt_scheduled, schedule_detail) VALUES ('" & segment_uuid & "', 'Line 2 quarterly', '2026-12-20', 0x" & BitConverter.ToString(Text.Encoding.ASCII.GetBytes(detail)).Replace("-", "") & ")")
        ' The schedule id is not inserted, so it is read back from the database.
        Dim schedule_id As String = _f.Scalar("SELECT sg_schedule_id FROM sg_schedule WHERE segment_UUID = '" & segment_uuid & "'").ToString
        Dim ds As DataSet = _f.Pdl.getSegmentScheduleList(schedule_id)
        ' Single also checks that the query gives exactly one row.
        Dim row As DataRow = ds.Tables("q_belmemex_as_schedule").Rows.Cast(Of DataRow).Single
        Assert.Equal(detail, row("schedule_detail"))
        Assert.Equal("Line 2 quarterly", row("user_tag_ident"))
    End Sub

    <Fact>
    Public Sub AssetMessagesOfASiteCodeWithAnApostrophe_AreListed()
        Dim asset_uuid As String = Guid.NewGuid().ToString().ToUpper()
        Dim segment_uuid As String = Guid.NewGuid().ToString().ToUpper()
        Dim agent_uuid As String = Guid.NewGuid().ToString().ToUpper()
        Dim msg_uuid As String = Guid.NewGuid().ToString().ToUpper()
        ' The asset's own site differs from the segment's site, so a match can only come through
        ' the segment's site code.
        _f.Exec("INSERT INTO asset (UUID, as_type_code, as_db_site, as_db_id, asset_org_site, user_tag_ident, rstat_type_code) VALUES ('" & asset_uuid & "', 1, 'BELMEMEX', 1, 'S401', 'Fan 1', 1)")
        _f.Exec("INSERT INTO asset_on_segment (asset_UUID, segment_uuid, gmt_installed, asset_org_site, rstat_type_code) VALUES ('" & asset_uuid & "', '" & segment_uuid & "', '2024-01-01', 'S401', 1)")
        ' The doubled quote is SQL escaping, so the stored code is O'Hare with one apostrophe.
        _f.Exec("INSERT INTO segment_on_site (site_code, segment_UUID) VALUES ('O''Hare', '" & segment_uuid & "')")
        _f.Exec("INSERT INTO agent (agent_uuid, name) VALUES ('" & agent_uuid & "', 'Bo')")
        _f.Exec("INSERT INTO belmemex_agent (agent_uuid, first_name, last_name) VALUES ('" & agent_uuid & "', 'Bo', 'Kim')")
        _f.Exec("INSERT INTO messages (UUID, msg_class_id, msg_type_id, agent_uuid, title, gmt_created, rstat_type_code) VALUES ('" & msg_uuid & "', 1, 1, '" & agent_uuid & "', 'Hangar fan', '2024-03-01', 1)")
        _f.Exec("INSERT INTO asset_msgs (asset_UUID, msg_UUID, asset_org_site, rstat_type_code) VALUES ('" & asset_uuid & "', '" & msg_uuid & "', 'S401', 1)")

        ' The site code is a filter value of the asset message list query.
        Dim list As DataSet = _f.Pdl.getAssetMsgList(, "O'Hare", asset_uuid)

        ' The keys are upper-cased before they are compared, and exactly this one message must be
        ' listed.
        Assert.Equal({msg_uuid}, list.Tables("q_belmemex_asset_msg_list").Rows.Cast(Of DataRow).Select(Function(r) r("msg_UUID").ToString.ToUpper).ToArray())
    End Sub

End Class
