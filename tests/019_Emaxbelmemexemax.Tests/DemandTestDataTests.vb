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
            ' The asset's nameplate horsepower (item 8, stored under type code 96), 200 HP.
            program.AddNameplateValue(uuid, 96, 200)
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
