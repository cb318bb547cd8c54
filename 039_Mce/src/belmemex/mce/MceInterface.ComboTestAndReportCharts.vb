Imports belmemex.util
Imports belmemex.util.methodInterfaceObjects

Namespace belmemex.mce
''' <summary>
''' The component commands of MceInterface that Mce.methodInterface and the data viewers call and
''' that the other file does not hold: the DC combo test, report charts, the P-series tester number,
''' closing, and the chart cursor line.
''' </summary>
Partial Public Class MceInterface

    ''' <summary>
    ''' The DC combo test ("showDCComboTest"): the armature and the field of the selected DC asset
    ''' (its DC standard test sections, armature first) tested in one run through the combo switch
    ''' box (ComboTestController).
    ''' </summary>
    Friend Sub initComboDcStandardTest()
        Try
            Dim refs As ReferenceObjects = ReferenceObjects.CreateReferenceObject(ui)
            Dim asset_org_site As String = ui.activeSelection.asset.asset_org_site
            Dim asset_UUID As String = ui.activeSelection.asset.asset_UUID
            Dim testSetup As DataSet = GetTestSetup(asset_org_site, asset_UUID)
            Dim summary As DataSet = pdo.getBelmeMexTechSummaryByAssetList(asset_UUID, True)
            Dim sections As DataRow() = summary.Tables("q_belmemex_tech_summary_by_asset_id").Select(
                "test_type_id = '" & CInt(ZenroLin.BelmemexTestTypes.DC_STANDARD) & "'", "belmemex_as_sect_id")
            If sections.Length < 2 Then
                InformUser.Info(MultiLang.Translate("The DC combo test needs an asset with an armature and a field."), MultiLang.Translate("DC Combo Test"))
                Exit Sub
            End If
            Dim armature As New MceTest(refs, NewComboDataStore(refs, testSetup, sections(0)), New DCStandardTest(refs))
            Dim field As New MceTest(refs, NewComboDataStore(refs, testSetup, sections(1)), New DCStandardTest(refs))
            Dim controller As New ComboTestController(refs, armature, field, testSetup)
            controller.DisplayForm()
        Catch ex As Exception
            Debug.DisplayError(ex, "initComboDcStandardTest")
        End Try
    End Sub

    ''' <summary>The data of one section of the combo test, from the asset and its DC standard test setup.</summary>
    Private Function NewComboDataStore(ByVal refs As ReferenceObjects, ByVal testSetup As DataSet, ByVal section As DataRow) As MceTestDataStore
        Dim data As New MceTestDataStore
        data.AssetSiteId = ui.activeSelection.asset.asset_org_site
        data.AssetUUID = ui.activeSelection.asset.asset_UUID
        data.AssetName = ui.activeSelection.asset.name
        data.BelmemexAssetSectionId = CInt(section("belmemex_as_sect_id"))
        data.TestTypeId = CInt(ZenroLin.BelmemexTestTypes.DC_STANDARD)
        data.TestName = If(section.Table.Columns.Contains("test_name"), section("test_name").ToString, "")
        data.Location = refs.Location
        data.DefVolt1 = CInt(SetupValue(testSetup, data.BelmemexAssetSectionId, 15, 500))
        data.TestFreq = CInt(SetupValue(testSetup, data.BelmemexAssetSectionId, 18, 1200))
        data.AmbTemp = SetupValue(testSetup, data.BelmemexAssetSectionId, 16, 40)
        data.ChargeTime = StandardTest.ChargeTimeFromTestSetup(testSetup, data.BelmemexAssetSectionId, data.TestTypeId)
        ' The test location picked for the DC standard test on the section, which DCStandardTest.SaveTest saves the test at.
        data.TestLocID = StandardTest.TestLocationFromTestSetup(testSetup, data.BelmemexAssetSectionId, data.TestTypeId)
        ' The readings' over-range values, measurement types and the set-up, as the standard test takes them.
        data.OverRangeDataSet = pdo.getMlocOverRangeList()
        data.belmemex_mloc_type_id_Cap = 88
        data.belmemex_mloc_type_id_ResPHtoPH(0) = 29
        data.belmemex_mloc_type_id_IndPHtoPH(0) = 38
        data.belmemex_mloc_type_id_CorrRes12 = 46
        data.TestSetupDS = testSetup
        Return data
    End Function

    Private Shared Function SetupValue(ByVal setup As DataSet, ByVal section_id As Integer, ByVal ts_nc_id As Integer, ByVal default_value As Single) As Single
        If setup Is Nothing OrElse Not setup.Tables.Contains("q_belmemex_ts_num_data_by_asset") Then Return default_value
        Dim rows() As DataRow = setup.Tables("q_belmemex_ts_num_data_by_asset").Select(String.Format(
            "belmemex_as_sect_id = '{0}' and test_type_id = '{1}' and ts_nc_id = '{2}'", section_id, CInt(ZenroLin.BelmemexTestTypes.DC_STANDARD), ts_nc_id))
        If rows.Length = 0 OrElse Not IsNumeric(rows(0)("data_value")) Then Return default_value
        Return CSng(rows(0)("data_value"))
    End Function

    ''' <summary>
    ''' A chart of a saved test for a report ("getChartForReport"): the test named by the
    ''' ChartInfoForReport is selected, its data viewer set up unshown (PI 100201, step voltage
    ''' 100901-3, bar to bar 100101, RIC 100401-4) and its chart returned with the report's header
    ''' data: {chart, data set}, or Nothing.
    ''' </summary>
    Friend Function getChartForReport(ByVal o As Object) As Object
        Dim info As ChartInfoForReport = TryCast(o, ChartInfoForReport)
        If info Is Nothing Then Return Nothing
        Try
            SelectTestHistory(info)
            Dim refs As ReferenceObjects = ReferenceObjects.CreateReferenceObject(ui)
            Dim viewer As Form = Nothing
            Select Case info.GraphID
                Case "100201"
                    Dim f As New PIData(refs)
                    f.setChartID = info.GraphID
                    If f.FormInitialize(1) Then viewer = f
                Case "100901", "100902", "100903"
                    Dim f As New StepVoltageData(refs)
                    f.setChartID = info.GraphID
                    If f.FormInitialize(1) Then viewer = f
                Case "100101"
                    Dim f As New BarToBarData(refs)
                    f.setChartID = info.GraphID
                    If f.FormInitialize(1) Then viewer = f
                Case "100401", "100402", "100403", "100404"
                    Dim f As New RICData(refs)
                    If f.FormInitialize(1) Then viewer = f
            End Select
            If viewer Is Nothing Then Return Nothing
            Dim chart As C1.Win.C1Chart.C1Chart = FindChart(viewer)
            Dim header As DataSet = MCEGraphing.CreateBasicInfoXMLForReport(pdo, ui.activeSelection.asset.name, info.AssetOrgSite, info.AssetUUID,
                                                                           info.GMTTestDateTime, viewer.Text, info.image_scale_index)
            Return New Object() {chart, header}
        Catch ex As Exception
            Debug.DisplayError(ex, "getChartForReport")
            Return Nothing
        End Try
    End Function

    Private Shared Function FindChart(ByVal parent As Control) As C1.Win.C1Chart.C1Chart
        For Each c As Control In parent.Controls
            If TypeOf c Is C1.Win.C1Chart.C1Chart Then Return DirectCast(c, C1.Win.C1Chart.C1Chart)
            Dim inner As C1.Win.C1Chart.C1Chart = FindChart(c)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    ''' <summary>Makes the test of info the asset manager's test history selection (as openChartForm does).</summary>
    Private Sub SelectTestHistory(ByVal info As ChartInfoForReport)
        Dim selection As New TestHistoryActiveSelection
        Dim asset As DataSet = pdo.getAssetsList("", info.AssetUUID)
        Dim sections As DataSet = pdo.getBelmeMexSectionsByAssetList(info.AssetOrgSite, info.AssetUUID)
        Dim testTypes As DataSet = pdo.getBelmeMexTestTypesBySectionList(info.belmemex_as_sect_id)
        selection.AssetOrgSite = info.AssetOrgSite
        selection.AssetUUID = info.AssetUUID
        selection.as_db_site = asset.Tables("asset").Rows(0).Item("as_db_site").ToString
        selection.as_db_id = asset.Tables("asset").Rows(0).Item("as_db_id").ToString
        selection.as_Type_Code = asset.Tables("asset").Rows(0).Item("as_type_code").ToString
        selection.date_time = info.GMTTestDateTime
        selection.belmemex_as_sect_id = info.belmemex_as_sect_id
        Dim sectionRows As DataRow() = sections.Tables("section_by_asset_id").Select("belmemex_as_sect_id = " & info.belmemex_as_sect_id)
        If sectionRows.Length > 0 Then selection.belmemex_as_sect_name = sectionRows(0)("belmemex_as_sect_name").ToString
        Dim typeRows As DataRow() = testTypes.Tables("q_belmemex_test_type_by_asset_section").Select("test_type_id = " & info.TestTypeID)
        If typeRows.Length > 0 Then selection.test_name = typeRows(0)("test_name").ToString
        selection.belmemex_class_name = "MCE"
        selection.test_type_id = info.TestTypeID
        ui.getComponentRef("AssetManager").methodInterface("setTestHistoryActiveSelection", selection)
    End Sub

    ''' <summary>The P-series tester's number (Z number), which it answers to its power-on; 0 and not found when it does not answer.</summary>
    Friend Sub setZNumber()
        Dim mcerun As Object = ui.getComponentRef("MCERunNet")
        Dim unitId As Short = 0
        Try
            If mcerun.MCEPowerOn(1, unitId, assemblyLocation, ui.ActiveSelection.isPractice) = 1 Then unitId = mcerun.PSeriesUnitID
            mcerun.CloseCommport(ui.ActiveSelection.isPractice)
        Catch ex As Exception
            Debug.WriteLine("setZNumber: " & ex.Message)
        End Try
        ui.ActiveSelection.hardWare.ZNumber = unitId.ToString
        ui.ActiveSelection.hardWare.TesterFound = (unitId <> 0)
    End Sub

    ''' <summary>On closing ("closecomponent"): leaves the tester with its port closed. True when it was closed or there is no tester.</summary>
    Friend Function ParkMCEShuttle() As Boolean
        Try
            Dim mcerun As Object = ui.getComponentRef("MCERunNet")
            If mcerun Is Nothing Then Return True
            mcerun.CloseCommport(ui.ActiveSelection.isPractice)
            Return True
        Catch ex As Exception
            Debug.WriteLine("ParkMCEShuttle: " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>Moves the cursor line of the form's chart to x (the bar or angle step selected).</summary>
    Friend Sub MoveVerticleLine(ByVal form As Control, ByVal x As Double)
        MCEGraphing.MoveVerticalLine(FindChart(form), x)
    End Sub

End Class
End Namespace
