''' <summary>
''' The model links of a selection of assets through the loaded data layer over the stand-in, as
''' 005 WarningSettings reads them for a multi-selection: getAssetModelList with the selected
''' assets' rows.
''' </summary>
<Collection("pdl")>
Public Class AssetModelListTests
    Private ReadOnly _f As PdlFixture

    Public Sub New(ByVal f As PdlFixture)
        _f = f
    End Sub

    <Fact>
    Public Sub ModelLinksOfSelectedAssets_LeaveOutARemovedLink()
        Dim first_asset As String = Guid.NewGuid().ToString().ToUpper()
        Dim second_asset As String = Guid.NewGuid().ToString().ToUpper()
        _f.Exec("INSERT INTO asset (UUID, as_type_code, as_db_site, as_db_id, asset_org_site, user_tag_ident, rstat_type_code) VALUES ('" & first_asset & "', 1, 'BELMEMEX', 1, 'S600', 'Pump 6', 1)")
        _f.Exec("INSERT INTO asset (UUID, as_type_code, as_db_site, as_db_id, asset_org_site, user_tag_ident, rstat_type_code) VALUES ('" & second_asset & "', 1, 'BELMEMEX', 1, 'S600', 'Pump 7', 1)")
        ' The first asset's model link was removed (rstat_type_code 3); the second one's stands.
        _f.Exec("INSERT INTO asset_model (asset_UUID, model_id, model_db_site, model_db_id, asset_org_site, rstat_type_code) VALUES ('" & first_asset & "', 61, 'S600', 1, 'S600', 3)")
        _f.Exec("INSERT INTO asset_model (asset_UUID, model_id, model_db_site, model_db_id, asset_org_site, rstat_type_code) VALUES ('" & second_asset & "', 62, 'S600', 1, 'S600', 1)")

        Dim selection As New DataSet
        selection.Tables.Add("asset")
        selection.Tables(0).Columns.Add("asset_UUID")
        selection.Tables(0).Rows.Add(first_asset)
        selection.Tables(0).Rows.Add(second_asset)
        Dim links As DataSet = _f.Pdl.getAssetModelList(selection)

        Dim link As DataRow = links.Tables(0).Rows.Cast(Of DataRow).Single
        Assert.Equal(second_asset, link("asset_UUID").ToString(), ignoreCase:=True)
    End Sub
End Class
