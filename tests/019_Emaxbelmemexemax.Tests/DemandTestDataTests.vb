''' <summary>
''' The common data of a test taken on demand (ATDRetriever.GetCommonActiveData, as PowerTest.RunPowerTestInternal
''' and the other tests of component "2" gather it for Mode.demand), with the main program behind the licence check
''' on the SQL Server stand-in: the asset the main window has selected and its nameplate summary through the data
''' layer (getBelmeMexAssetSummaryList), which the calculations read (full-load HP, amps, speed).
''' </summary>
Public Class DemandTestDataTests
    Private Shared ReadOnly TestData As Type = ProgramComponents.LibraryType("ZenroLin.belmemex", "ZenroLin.belmemex.emax.ActiveTestData")
    Private Shared ReadOnly Retriever As Type = ProgramComponents.LibraryType("Emax.belmemex.emax", "Emax.belmemex.emax.ATDRetriever")
    Private Shared ReadOnly TestMode As Type = ProgramComponents.LibraryType("ZenroLin.belmemex", "ZenroLin.belmemex.emax.Mode")

    <Fact>
    Public Sub TestOnDemand_IsOfTheSelectedAsset_WithItsNameplate()
        Using program As New ProgramBehindTheCheck
            Dim uuid = program.NewAsset("Motor 4")
            ' The asset's nameplate horsepower (item 8, in the nameplate group of its asset type), 200 HP.
            program.Exec("insert into ref_belmemex_groups (group_id, np_ordering_seq, group_name) values (1, 1, 'Nameplate');" &
                         "insert into ref_belmemex_as_nc_type (belmemex_as_nc_type_id, anc_type_code, anc_db_site, anc_db_id, num_or_chr) values (8, 8, 'BELMEMEX', 1, 'N');" &
                         "insert into ref_belmemex_grp_as_nc_type (belmemex_as_nc_type_id, group_id, as_db_site, as_db_id, as_type_code, ordering_seq, np_sum_ordering_seq, belmemex_as_type_id) values (8, 1, 'BELMEMEX', 1, 1, 1, 1, 1);" &
                         "insert into asset_num_data (UUID, asset_UUID, an_type_code, an_db_site, an_db_id, asset_org_site, data_value, eu_db_site, eu_db_id, eu_type_code, rstat_type_code) values (newid(), @asset, 8, 'BELMEMEX', 1, @site, 200, '0000000000000000', 0, 1, 1)",
                         "@asset", New Guid(uuid), "@site", ProgramBehindTheCheck.SiteCode)
            With program.Form.activeSelection
                .asset.asset_UUID = uuid
                .asset.asset_org_site = ProgramBehindTheCheck.SiteCode
                .asset.belmemex_as_type_id = "1"
                .test.belmemex_as_sect_id = "1"
            End With
            Dim refs As Object = ProgramComponents.LibraryType("belmemex.util", "ReferenceObjects").GetMethod("CreateReferenceObject").Invoke(Nothing, {program.Form})

            Dim atd As Object = Activator.CreateInstance(TestData)
            atd.setUiRef(program.Form)
            atd.setpdoRef(refs.Pdo)
            atd.com.m_TestTypeId = 13
            atd.com.m_Mode = [Enum].Parse(TestMode, "demand")
            Assert.True(Activator.CreateInstance(Retriever, refs).GetCommonActiveData(atd, Nothing, False))

            Assert.Equal(uuid, atd.com.m_AssetUUID)
            Assert.Equal(ProgramBehindTheCheck.SiteCode, atd.com.m_AssetOrgSite)
            Assert.Equal("1", CStr(atd.com.m_BelmemexAssetSectionId))
            Assert.Equal(200.0F, CSng(atd.com.m_NPHP))
        End Using
    End Sub
End Class
