''' <summary>
''' Asset jobs through the loaded data layer over the stand-in: the asset rows (getTableDataList, as
''' editAsset takes them), an edit (update_asset) and the remove by asset id
''' (delete_asset_using_asset_id) that 023's site removal uses. getAssetsList (query_as) needs the
''' stand-in to take T-SQL's nested join (... RIGHT OUTER JOIN a INNER JOIN b ON .. ON ..), not yet there.
''' </summary>
<Collection("pdl")>
Public Class AssetTests
    Private ReadOnly _f As PdlFixture

    Public Sub New(ByVal f As PdlFixture)
        _f = f
    End Sub

    <Fact>
    Public Sub AssetIsReadEditedAndRemoved()
        Dim pdl As Object = _f.Pdl
        Dim asset_uuid As String = Guid.NewGuid().ToString().ToUpper()
        Dim segment_uuid As String = Guid.NewGuid().ToString().ToUpper()
        ' An installed motor.
        _f.Exec("INSERT INTO asset (UUID, as_type_code, as_db_site, as_db_id, asset_org_site, user_tag_ident, lc_health_level_id, rstat_type_code) VALUES ('" & asset_uuid & "', 901, 'R', 0, 'S300', 'Motor 1', 1, 1)")
        _f.Exec("INSERT INTO asset_on_segment (asset_UUID, segment_uuid, gmt_installed, asset_org_site, segment_site, rstat_type_code) VALUES ('" & asset_uuid & "', '" & segment_uuid & "', '2024-01-01', 'S300', 'S300', 1)")

        Dim where As String = "where UUID = '" & asset_uuid & "'"
        Dim assets As DataSet = pdl.getTableDataList("asset", , where)
        Assert.Equal("Motor 1", assets.Tables("asset").Rows(0)("user_tag_ident"))

        assets.Tables("asset").Rows(0)("user_tag_ident") = "Motor 2"
        Assert.True(pdl.editAsset(assets, "S300"))
        Assert.Equal("Motor 2", CType(pdl.getTableDataList("asset", , where), DataSet).Tables("asset").Rows(0)("user_tag_ident"))

        Assert.True(pdl.removeAsset("S300", asset_uuid))
        Assert.Equal(0, CInt(_f.Scalar("SELECT COUNT(*) FROM asset WHERE UUID = '" & asset_uuid & "'")))
    End Sub
End Class
