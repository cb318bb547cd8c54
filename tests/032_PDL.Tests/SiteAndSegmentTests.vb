''' <summary>
''' Site and segment jobs through the data layer as the main program loads it, over the stand-in:
''' a get, a create (from the template the callers fill), an edit and a remove each, with the
''' insert/update/delete rules of Req\InsertDef.xml, UpdateDef.xml and DeleteDef.xml.
''' </summary>
<Collection("pdl")>
Public Class SiteAndSegmentTests
    Private ReadOnly _f As PdlFixture

    Public Sub New(ByVal f As PdlFixture)
        _f = f
    End Sub

    <Fact>
    Public Sub SiteIsCreatedReadEditedAndRemovedAsTheCallersDoIt()
        Dim pdl As Object = _f.Pdl
        ' 048 createSiteByAccountManager: the template row, then createSite.
        Dim site_ds As DataSet = pdl.getSiteTemplate()
        Dim row As DataRow = site_ds.Tables("q_belmemex_site_tmp").NewRow
        row("site_code") = "S100"
        row("enterprise_id") = 7
        row("site_id") = 100
        row("st_type_code") = 2
        row("user_tag_ident") = "Plant 1"
        row("name") = "Customer Database"
        row("rstat_type_code") = 1
        site_ds.Tables("q_belmemex_site_tmp").Rows.Add(row)
        site_ds.AcceptChanges()
        pdl.createSite(site_ds, , False, "S100", 1)

        Dim sites As DataSet = pdl.getSitesList("S100")
        Assert.Equal("Plant 1", sites.Tables("site").Rows(0)("user_tag_ident"))
        ' UUID is the definition's dynamic key: filled on insert.
        Assert.False(IsDBNull(sites.Tables("site").Rows(0)("UUID")))

        sites.Tables("site").Rows(0)("user_tag_ident") = "Plant 2"
        Assert.True(pdl.editSite(sites, "S100"))
        Assert.Equal("Plant 2", CType(pdl.getSitesList("S100"), DataSet).Tables("site").Rows(0)("user_tag_ident"))

        ' 023 FormDeleteSiteProgress removes a site by marking it deleted (rstat_type_code 3).
        sites = pdl.getSitesList("S100")
        sites.Tables("site").Rows(0)("rstat_type_code") = 3
        Assert.True(pdl.editSite(sites, "S100"))
        Assert.Equal(0, CType(pdl.getSitesList("S100", True), DataSet).Tables("site").Rows.Count)
        Assert.Equal(1, CType(pdl.getSitesList("S100"), DataSet).Tables("site").Rows.Count)
    End Sub

    <Fact>
    Public Sub SegmentIsCreatedFromItsTemplateReadEditedAndRemoved()
        Dim pdl As Object = _f.Pdl
        Dim parent_uuid As String = Guid.NewGuid().ToString()
        ' 005 FormAddSegment: one row in each template table, then createSegment.
        Dim segment_ds As DataSet = pdl.getSegmentTemplate()
        Dim sg As DataRow = segment_ds.Tables("q_belmemex_sg_tmp").NewRow
        sg("sg_db_site") = "0000000000000000"
        sg("sg_db_id") = 0
        sg("sg_type_code") = 3
        sg("user_tag_ident") = "Line 1"
        sg("name") = "Line 1"
        sg("segment_group_yn") = "N"
        sg("is_virtual") = 0
        sg("rstat_type_code") = 1
        segment_ds.Tables("q_belmemex_sg_tmp").Rows.Add(sg)
        Dim child As DataRow = segment_ds.Tables("segment_children").NewRow
        child("segment_uuid") = parent_uuid
        child("ordering_seq") = 1
        child("rstat_type_code") = 1
        segment_ds.Tables("segment_children").Rows.Add(child)
        Dim on_site As DataRow = segment_ds.Tables("q_belmemex_sg_on_site_tmp").NewRow
        on_site("site_code") = "S200"
        on_site("rstat_type_code") = 1
        segment_ds.Tables("q_belmemex_sg_on_site_tmp").Rows.Add(on_site)

        Dim keys As New DataSet
        Assert.True(pdl.createSegment(segment_ds, keys, "S200"))
        Dim segment_uuid As String = keys.Tables("keys").Rows(0)("value").ToString()

        ' The new key was carried into the link rows (foreign_key columns of the definition).
        Dim links As DataSet = pdl.getTableDataList("segment_child", , "where child_segment_uuid = '" & segment_uuid & "'")
        Assert.Equal(parent_uuid, links.Tables(0).Rows(0)("segment_uuid").ToString(), ignoreCase:=True)

        Dim segment As DataSet = pdl.getSegment(segment_uuid)
        Assert.Equal("Line 1", segment.Tables("segment").Rows(0)("user_tag_ident"))
        Assert.Equal("S200", segment.Tables("segment").Rows(0)("segment_site"))

        segment.Tables("segment").Rows(0)("user_tag_ident") = "Line 2"
        Assert.True(pdl.editSegment(segment, "S200"))
        Assert.Equal("Line 2", CType(pdl.getSegment(segment_uuid), DataSet).Tables("segment").Rows(0)("user_tag_ident"))

        ' 005 FormRemoveSegment: the parent links merged with the segment, then removeSegment.
        Dim remove_ds As DataSet = pdl.getTableDataList("segment_child", , "where child_segment_UUID='" & segment_uuid & "'")
        remove_ds.Merge(pdl.getSegment(segment_uuid))
        Assert.True(pdl.removeSegment(remove_ds))
        Dim after As DataSet = pdl.getSegment(segment_uuid)
        Assert.True(Not after.Tables.Contains("segment") OrElse after.Tables("segment").Rows.Count = 0)
        Assert.Equal(0, CInt(_f.Scalar("SELECT COUNT(*) FROM segment_child WHERE child_segment_uuid = '" & segment_uuid & "'")))
    End Sub
End Class
