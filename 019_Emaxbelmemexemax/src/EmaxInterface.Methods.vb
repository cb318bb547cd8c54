''' <summary>
''' The verbs the main program and the other components call on component "2" through
''' methodInterface (its registry name): "testpower" (the test selection's power test, run on the set-up panel it
''' shows; a power window's Retest where no power test is set up there), "testdemod" (the
''' demodulation test the test selection's Test starts, on the set-up panel it shows), "setassetaa" /
''' "setmodelaa" (an asset's or model's alert/alarm template, handed as an object with
''' asset_dataset and global_aa_dataSet, given back filled, as the callers read it) and "setassetts" /
''' "setmodelts" (their test set-up), "displaywaterfallgraph" (the history (waterfall) window of the
''' test history's selected dates, handed as its DataGraphArgs) and "testeccen" (the test selection's Test button on
''' an eccentricity test: run on the set-up panel the selection shows; "testrotor", "testinrush", "testdcpower" and
''' "testdccurrent" the same for a rotor evaluation, in-rush, DC power and DC current test, "testdcinrush" the DC in-rush; "testauto" the AC auto test,
''' its results shown in the auto test's windows, "testdcauto" the DC auto test the same), "dataeccen" (the test history's data viewer of a
''' saved eccentricity test: the selected test opened on its spectrum window), "datademod" (the same for a saved
''' demodulation test; "datarotor", "datainrush", "datadcpower", "datadccurrent" and "datapower" the same for the other five) and "getchartforreport" (a saved test's chart
''' for a report, as 021 asks it of each technology component) and "findemaxtest" (the start-up on a tester that its interface
''' file names: looks for the EMAX tester, on the modular path through component "MCIRunM"'s Online). Any other verb does
''' nothing and gives Nothing.
''' </summary>
Partial Public Class EmaxInterface

    Public Function methodInterface(ByVal interface_name As String, Optional ByRef interface_object As Object = Nothing) As Object
        Select Case interface_name.ToLower
            Case "testpower"
                Dim start_form As DataRow = _testSelectController?.StartForm?(0)
                If start_form Is Nothing OrElse CInt(start_form("TestTypeId")) <> BelmemexTestTypes.PowerTest Then Return RunPowerRetest()
                RunPowerTest(_testSelectController)
            Case "testdemod"
                RunDemodTest(_testSelectController)
            Case "setassetaa"
                setAssetAA(interface_object.asset_dataset, interface_object.global_aa_dataSet)
                Return interface_object
            Case "setmodelaa"
                setModelAA(interface_object.asset_dataset, interface_object.global_aa_dataSet)
                Return interface_object
            Case "setassetts"
                setAssetTS(interface_object)
            Case "setmodelts"
                setModelTS(interface_object)
            Case "displaywaterfallgraph"
                Call New WaterfallFormInitializer(_refs).DisplayWaterfallGraph(interface_object)
            Case "testeccen"
                RunEccenTest(_testSelectController)
            Case "testrotor"
                RunCurrentTest(_testSelectController)
            Case "testinrush"
                RunInRushTest(_testSelectController)
            Case "testdcpower"
                RunDCPower(_testSelectController)
            Case "testdccurrent"
                RunDCCurrentTest(_testSelectController)
            Case "testauto"
                RunAutoTest(_testSelectController, "AutoShowGraphs")
            Case "testdcinrush"
                RunDCInRushTest(_testSelectController)
            Case "testdcauto"
                RunDCAutoTest(_testSelectController, "DCAutoShowGraphs")
            Case "dataeccen"
                ShowSavedTest("EccenSpectrum", "eccentricity")
            Case "datademod"
                ShowSavedTest("DemodSpectrum", "demodulation")
            Case "datarotor"
                ShowSavedTest("RotEvalSpectrum", "RotorEvaluation")
            Case "datainrush"
                ShowSavedTest("InRushSpectrum", "InRushStartUp")
            Case "datadcpower"
                ShowSavedTest("DCPowerTimeDomain", "DCPower")
            Case "datadccurrent"
                ShowSavedTest("DCCurrentSpectrum", "DCCurrent")
            Case "datapower"
                ShowSavedTest("PowerPhasor", "Power")
            Case "getchartforreport"
                Return getChartForReportObject(interface_object)
            Case "findemaxtest"
                Dim modular_ref As Object = _refs.GetComponentRef("MCIRunM")
                If modular_ref IsNot Nothing Then setOnline = modular_ref.Online
                RunFindEmaxTest()
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' The test the test history has selected (activeSelection.testHistory), loaded from the data layer as saved, its
    ''' values kept as the defaults the corrections start from and return to (as the display interface does), and opened
    ''' on its start window.
    ''' </summary>
    Private Sub ShowSavedTest(ByVal interface_name As String, ByVal control_def_test_name As String)
        Dim saved As New ActiveTestData
        saved.setUiRef(UI)
        saved.assemblyLocation = assemblyLocation
        saved.setpdoRef(_pdoObj)
        saved.com.m_Mode = Mode.TestHistory
        saved.com.m_IsTestSaved = True
        saved.com.controlDefTestName = control_def_test_name
        ' Charted when it was taken: a demodulation keeps the speed verified and saved then (the speed band's peak is a new capture's first guess).
        saved.demod.Spec.LoadedOnceBefore = True
        Call New ATDRetriever(_refs).GetCommonActiveData(saved)
        EmaxCalculations.SetDefaultValues(saved)
        FormInitializer.InitForm(saved, interface_name).Show()
    End Sub

    ''' <summary>
    ''' A new power test of the selected asset with its stored test set-up, calculated and shown in the
    ''' power phasor window (as a Retest does). Nothing when the capture or calculation fails.
    ''' </summary>
    Private Function RunPowerRetest() As ActiveTestData
        Dim site As String = _refs.UI.activeSelection.asset.asset_org_site
        Dim uuid As String = _refs.UI.activeSelection.asset.asset_UUID
        Dim test_setup As DataSet = _pdoObj.getTestSetupDatasetByAsset(site, uuid)
        Dim power_test As New PowerTest(Nothing, _refs)
        Dim atd As ActiveTestData = power_test.RunPowerTestInternal("PowerPhasor", "Power", test_setup, True, BelmemexTestTypes.PowerTest, CaptureDesign.ACPowerSix, False)
        If atd Is Nothing Then Return Nothing
        Dim form = FormInitializer.InitForm(atd, "PowerPhasor")
        form.show()
        Return atd
    End Function

    ''' <summary>
    ''' The chart of a saved test for a report: the test the ChartInfoForReport names, loaded in Report mode, and its
    ''' chart by the report's chart number (ChartForReport: 1301 power time domain, 1501 demodulation spectrum, ...)
    ''' with the report's header data, as component "1" answers the same verb.
    ''' </summary>
    Private Function getChartForReportObject(ByVal info As Object) As Global.belmemex.util.methodInterfaceObjects.ChartReportReturnObject
        Dim atd As New ActiveTestData
        atd.assemblyLocation = assemblyLocation
        atd.setUiRef(UI)
        atd.setpdoRef(_pdoObj)
        atd.com.m_Mode = Mode.Report
        Call New ATDRetriever(_refs).GetCommonActiveData(atd, info, True)
        Dim data As Object() = getChartForReport(info.GraphID, atd)
        Dim answer As New Global.belmemex.util.methodInterfaceObjects.ChartReportReturnObject With {.TechClassID = "2", .ReturnTypeID = "0"}
        If data IsNot Nothing Then
            answer.ReturnObject = data(0)
            answer.ReturnDataSet = data(1)
            If Not TypeOf data(0) Is C1.Win.C1Chart.C1Chart Then answer.ReturnTypeID = "1"
        End If
        Return answer
    End Function
End Class
