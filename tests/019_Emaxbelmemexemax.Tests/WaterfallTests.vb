''' <summary>
''' The history (waterfall) view of component "2", behind the licence check: two power tests of an asset saved through
''' the data layer (as SavedPowerTestTests saves one), then the dates the test history hands on with "displaywaterfallgraph"
''' to the component, which loads each saved test and opens the power FFT waterfall.
''' </summary>
Public Class WaterfallTests
    Private Shared ReadOnly PowerCalculation As Type = ProgramComponents.LibraryType("Emax.belmemex.emax", "Emax.belmemex.emax.calculations.Power")
    Private Shared ReadOnly SavePower As Type = ProgramComponents.LibraryType("Emax.belmemex.emax", "Emax.belmemex.emax.SavePowerData")

    ''' <summary>What the test history window hands on (its DataGraphArgs), read late-bound by the component.</summary>
    Public Class GraphArguments
        Public SelectedDates As List(Of String)
        Public AssetOrgSite As String
        Public AssetUUID As String
        Public AssetSectionId As Integer
        Public TestTypeId As Integer
    End Class

    Friend Shared Sub SavePowerTest(program As ProgramBehindTheCheck, refs As Object, uuid As String, gmt As String)
        Dim template As DataSet = refs.Pdo.getBelmeMexTestTemplate("13", "1", uuid, ProgramBehindTheCheck.SiteCode)
        Dim atd As Object = PowerTestTests.CapturedPowerTest()
        atd.setUiRef(program.Form)
        atd.setpdoRef(refs.Pdo)
        atd.com.m_TestDataTemplate = template
        atd.com.m_AssetUUID = uuid
        atd.com.m_AssetOrgSite = ProgramBehindTheCheck.SiteCode
        atd.com.m_BelmemexAssetSectionId = "1"
        atd.com.m_TestTypeId = 13
        atd.com.m_BelmemexTechClassId = 2
        atd.com.m_GMTTestDateTime = gmt
        Assert.True(Activator.CreateInstance(PowerCalculation, refs, atd).CalcPower(True, CShort(1)))
        Dim save As Object = Activator.CreateInstance(SavePower, atd)
        save.FillPowerTestEventNumData(template, gmt, uuid, ProgramBehindTheCheck.SiteCode)
        save.FillPowerScalarData(template)
        Assert.True(save.Save())
    End Sub

    Private Shared Function RowColor(list As ListView, index As Integer) As Drawing.Color
        Return list.Items(index).ForeColor
    End Function

    <Fact>
    Public Sub PowerFftWaterfall_ListsEachSavedTest_AndStepsTheHighlightThroughThem()
        Using program As New ProgramBehindTheCheck
            Dim uuid = program.NewAsset("Motor 1")
            program.Form.activeSelection.asset.asset_UUID = uuid
            program.Form.activeSelection.asset.asset_org_site = ProgramBehindTheCheck.SiteCode
            program.Form.activeSelection.asset.name = "Motor 1"
            Dim refs As Object = ProgramComponents.LibraryType("belmemex.util", "ReferenceObjects").GetMethod("CreateReferenceObject").Invoke(Nothing, {program.Form})
            SavePowerTest(program, refs, uuid, "2026-12-14 20:00:00")
            SavePowerTest(program, refs, uuid, "2026-12-14 21:00:00")
            Assert.Equal(2, CInt(program.Scalar("select count(*) from belmemex_test_event")))

            ' The asset's power row of the test history, as selected when the history hands the dates on.
            With program.Form.activeSelection.testHistory
                .asset_UUID = uuid
                .asset_org_site = ProgramBehindTheCheck.SiteCode
                .asset_name = "Motor 1"
                .asset_location = "Plant"
                .belmemex_as_sect_id = "1"
                .test_type_id = 13
            End With
            Dim args As New GraphArguments With {.SelectedDates = New List(Of String) From {"2026-12-14 20:00:00", "2026-12-14 21:00:00"},
                .AssetOrgSite = ProgramBehindTheCheck.SiteCode, .AssetUUID = uuid, .AssetSectionId = 1, .TestTypeId = 13}
            Dim boxes = MessageBoxAnswerer.Run(Sub() program.Emax.methodInterface("displaywaterfallgraph", args), Function(caption, text) DialogResult.OK)
            Assert.Empty(boxes)

            ' The window opens in the main window (BelmemexForm.Show(False) with the form made as its child).
            Dim window As Form = program.Form.MdiChildren.Single(Function(f) f.GetType.Name = "PowerFFTWaterfall")
            Try
                Assert.Equal("Motor 1", window.Text)
                Dim list = CType(window.Controls.Find("listChartData", True).Single, ListView)
                Dim chart As Object = window.Controls.Find("WaterfallChart", True).Single
                ' One row per saved test, in the order of the dates, each checked, its three phase series in the chart
                ' (one phase on view), each from the test's spectrum.
                Assert.Equal(2, list.Items.Count)
                Assert.All(list.Items.Cast(Of ListViewItem), Sub(i) Assert.True(i.Checked))
                Assert.NotEqual(list.Items(0).Text, list.Items(1).Text)
                Assert.Equal(6, CInt(chart.Series.Count))
                Assert.Equal(1024, CInt(list.Items(0).Tag.PhaseOne.Points.Count))
                ' Phase 1's power (120 V x 10 A) has its line at 120 Hz (bin 64 of 1.875 Hz): 1.2 kW.
                Assert.Equal(1.2, CDbl(list.Items(0).Tag.PhaseOne.Points(64).YValues(0)), 2)
                ' Its Voltage Current FFT menu opens the V/C FFT waterfall: I1's 14.1 A peak at 60 Hz, 23 dB.
                ProgramBehindTheCheck.Invoke(window, "VoltageCurrentFFTToolStripMenuItem_Click", Nothing, EventArgs.Empty)
                Dim vc As Form = program.Form.MdiChildren.Single(Function(f) f.GetType.Name = "VCFFTWaterfall")
                Dim i1 As Object = CType(vc.Controls.Find("listChartData", True).Single, ListView).Items(0).Tag.PhaseOne
                vc.Close()
                Assert.Equal(60.0, CDbl(i1.Points(31).XValue), 3)
                Assert.Equal(20 * Math.Log10(10 * Math.Sqrt(2)), CDbl(i1.Points(31).YValues(0)), 1)
                Assert.Equal(2, CInt(chart.ActiveSeries.Count))
                ' The latest test is highlighted when the window opens: its row red, the other black.
                Assert.Equal(Drawing.Color.Red, RowColor(list, 1))
                Assert.Equal(Drawing.Color.Black, RowColor(list, 0))
                Assert.Same(list.Items(1).Tag.PhaseOne, chart.CurrentlySelectedSeries)
                ' Up steps the highlight to the earlier test (the button's click, its window hidden behind the main window here).
                ProgramBehindTheCheck.Invoke(window, "btnPrevious_Click", window.Controls.Find("btnPrevious", True).Single, EventArgs.Empty)
                Assert.Equal(Drawing.Color.Red, RowColor(list, 0))
                Assert.Equal(Drawing.Color.Black, RowColor(list, 1))
                Assert.Same(list.Items(0).Tag.PhaseOne, chart.CurrentlySelectedSeries)
            Finally
                window.Close()
            End Try
        End Using
    End Sub
End Class
