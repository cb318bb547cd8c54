''' <summary>
''' The catch-up of an imported asset (PDL.runImportAssetCatchUp, PDS and clsDBImportCatchupProcess) through the loaded
''' data layer over the stand-in: the rows an asset of an older version lacks are added from the reference tables.
''' </summary>
<Collection("pdl")>
Public Class ImportCatchupTests
    Private ReadOnly _f As PdlFixture

    Public Sub New(ByVal f As PdlFixture)
        _f = f
    End Sub

    <Fact>
    Public Sub AssetWithTwoDrivesGetsTheDriveTestLocations()
        Dim asset_uuid As String = Guid.NewGuid().ToString().ToUpper()
        ' A DC motor (sections 4 and 5) imported without its test locations, with two drives on it, and the test
        ' location items of drive-equipped DC motors.
        _f.Exec("INSERT INTO asset (UUID, as_db_site, as_db_id, as_type_code, asset_org_site, user_tag_ident) VALUES ('" & asset_uuid & "', 'BELMEMEX', 1, 4, 'S300', 'DC 1')")
        _f.Exec("INSERT INTO drive_on_asset (asset_UUID, manufacturer) VALUES ('" & asset_uuid & "', 'Drive A'), ('" & asset_uuid & "', 'Drive B')")
        _f.Exec("INSERT INTO belmemex_test_location (test_loc_id, belmemex_as_type_id, belmemex_tech_class_id, belmemex_as_sect_id, has_drive, excite_type) VALUES (903, 4, 1, 4, 1, 0), (904, 4, 1, 5, 1, 0), (905, 4, 2, 4, 1, 0)")
        _f.Exec("INSERT INTO belmemex_test_loc_items (Test_Loc_ID, Test_Loc_Item_ID, Test_Loc_Type_ID, ordering_seq, name, display) VALUES (903, 903, 0, -1, 'Drive', 1), (904, 904, 0, -1, 'Drive', 1), (905, 905, 0, -1, 'Drive', 1)")

        Assert.True(_f.Pdl.runImportAssetCatchUp("S300", asset_uuid))

        ' One test location for each test type of the two sections, each on the drive item.
        Assert.Equal(CInt(_f.Scalar("SELECT COUNT(*) FROM ref_belmemex_sect_test_type WHERE belmemex_as_sect_id IN (4, 5)")),
                     CInt(_f.Scalar("SELECT COUNT(*) FROM ts_test_location WHERE asset_UUID = '" & asset_uuid & "' AND test_loc_item_id IN (903, 904, 905)")))
    End Sub
End Class
