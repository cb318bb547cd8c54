''' <summary>
''' A saved power test's chart for a report: component "2", loaded by the main program behind the licence check, asked
''' with "getchartforreport" as 021's Word template loader asks each technology component (the chart numbers of 020's
''' emax_charts.xml), loads the saved test and answers with its chart.
''' </summary>
Public Class ReportChartTests
    Private Shared ReadOnly PowerCalculation As Type = ProgramComponents.LibraryType("Emax.belmemex.emax", "Emax.belmemex.emax.calculations.Power")
    Private Shared ReadOnly SavePower As Type = ProgramComponents.LibraryType("Emax.belmemex.emax", "Emax.belmemex.emax.SavePowerData")
    Private Shared ReadOnly ChartInfo As Type = ProgramComponents.LibraryType("belmemex.util", "belmemex.util.methodInterfaceObjects.ChartInfoForReport")

    <Fact>
    Public Sub SavedPowerTest_GivesItsTimeDomainChartForAReport()
        Using program As New ProgramBehindTheCheck
            ' The motor in a site folder, as the asset list the report loads it from holds it.
            Dim uuid = NewAssetThroughPdl(program.Pdl, "Motor 1", ProgramBehindTheCheck.SiteCode, Guid.NewGuid.ToString.ToUpper)
            With program.Form.activeSelection
                .asset.asset_UUID = uuid
                .asset.asset_org_site = ProgramBehindTheCheck.SiteCode
            End With
            Dim refs As Object = ProgramComponents.LibraryType("belmemex.util", "ReferenceObjects").GetMethod("CreateReferenceObject").Invoke(Nothing, {program.Form})
            ' A power test (120 V and 10 A a phase) calculated and saved as the power windows' Save does.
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
            atd.com.m_GMTTestDateTime = "2026-12-14 20:00:00"
            Assert.True(Activator.CreateInstance(PowerCalculation, refs, atd).CalcPower(True, CShort(1)), "calculated")
            Dim save As Object = Activator.CreateInstance(SavePower, atd)
            save.FillPowerTestEventNumData(template, atd.com.m_GMTTestDateTime, uuid, ProgramBehindTheCheck.SiteCode)
            save.FillPowerScalarData(template)
            Assert.True(save.Save(), "saved")

            ' The report's question for the power graph (chart 1301) of the motor's last power test.
            Dim info As Object = Activator.CreateInstance(ChartInfo)
            info.AssetOrgSite = ProgramBehindTheCheck.SiteCode
            info.AssetUUID = uuid
            info.TestTypeID = "13"
            info.belmemex_as_sect_id = "1"
            info.GMTTestDateTime = refs.Pdo.getLastTestEventString(ProgramBehindTheCheck.SiteCode, uuid, "13", "1")
            info.GraphID = "1301"
            info.ComponentID = "2"
            Dim answer As Object = Nothing
            Dim boxes = MessageBoxAnswerer.Run(Sub() answer = program.Emax.methodInterface("getchartforreport", info), Function(caption, text) DialogResult.OK)
            Assert.Empty(boxes)
            Assert.Equal("0", answer.getReturnObjectID())
            Dim chart As Object = answer.ReturnObject
            Assert.NotNull(chart)
            ' The three voltages and currents drawn, as the report draws the chart at its tag's size.
            Dim series As Integer = 0
            For Each group In chart.ChartGroups
                series += group.ChartData.SeriesList.Count
            Next
            Assert.True(series >= 3, "series: " & series)
            ' Its axes span the signal: the currents' 10 A (14.14 A peak), the line-to-line voltages' 294 V peak.
            Assert.Equal(14.14, CDbl(chart.ChartArea.AxisY.Max), 1)
            Assert.Equal(294.0, CDbl(chart.ChartArea.AxisY2.Max), 0)
            Using picture As New Drawing.Bitmap(CType(chart.GetImage(New Drawing.Size(400, 300)), Drawing.Image))
                Dim colours As New HashSet(Of Integer)
                For x = 0 To picture.Width - 1 Step 3
                    For y = 0 To picture.Height - 1 Step 3
                        colours.Add(picture.GetPixel(x, y).ToArgb())
                    Next
                Next
                Assert.True(colours.Count > 3, "colours: " & colours.Count)
            End Using
            Assert.NotNull(answer.ReturnDataSet)
        End Using
    End Sub
End Class

