''' <summary>
''' Component "CostAnalysis" as the main program loads it (Req\mcegold.reg), behind the licence check,
''' over the data layer and the SQL Server stand-in. Expected values are worked out by hand from the
''' formulas the motor calculations name (shaft kW = 0.746 x HP, input kW = shaft kW / efficiency,
''' energy cost = kWh x price + kW x demand charge x peak months).
''' </summary>
Public Class CostAnalysisTests

    ''' <summary>
    ''' The nameplate of a motor as the data layer keeps it: asset_num_data rows whose an_type_code
    ''' the schema's value types (ref_belmemex_as_nc_type) map to the nameplate ids the screen reads.
    ''' </summary>
    Private Shared Sub Nameplate(w As MainWindow, asset_uuid As String, values As Dictionary(Of Integer, Double))
        For Each value In values
            w.Exec("INSERT INTO asset_num_data (UUID, asset_UUID, an_type_code, an_db_site, an_db_id, asset_org_site, data_value, rstat_type_code) VALUES (@p0, @p1, @p2, '0000000000000000', 1, @p3, @p4, 1)",
                   Guid.NewGuid.ToString, asset_uuid, NameplateCodes(value.Key), MainWindow.Site, value.Value)
        Next
    End Sub

    ''' <summary>Nameplate id (belmemex_as_nc_type_id) and the an_type_code the schema stores it under.</summary>
    Private Shared ReadOnly NameplateCodes As New Dictionary(Of Integer, Integer) From {
        {9, 98}, {8, 96}, {7, 61}, {10, 115}, {13, 123}, {11, 118}, {12, 119}, {6, 120}, {31, 4}}

    Private Shared Function OpenCostAnalysis(w As MainWindow, screen As FormsOnScreen) As Form
        Dim form As Form = Nothing
        Dim shown = MessageBoxAnswerer.Run(
            Sub()
                screen.Watch()
                w.Form.Show()
                w.Component("CostAnalysis").methodInterface("showcostanalysis", Nothing)
                form = w.Form.MdiChildren.FirstOrDefault(Function(f) f.GetType.Name = "FormCostAnalysis")
            End Sub, Function(caption, text) DialogResult.OK)
        Assert.Empty(shown)
        Return form
    End Function

    <Fact>
    Public Sub CalculateEfficiency_GivesTheNameplateEfficiencyAtNameplateSpeedAndVoltage_AndFollowsSpeedAndVoltage()
        Using w As New MainWindow
            Dim cost_analysis As Object = w.Component("CostAnalysis")
            ' 60 Hz, 1750 rpm nameplate (4 poles, 1800 rpm synchronous), 93.6 %, 460 V.
            Assert.Equal(0.936, CDbl(cost_analysis.CalculateEfficiency(60, 1750.0F, 1750.0F, 0.936F, 460.0F, 460.0F)), 4)
            ' 5 % over nameplate voltage: the voltage term 0.0791v - 2.1103v^2 - 1.342v^3 + 31.169v^4 + 2.2312v^5 at v = 0.05.
            Assert.Equal(0.9348, CDbl(cost_analysis.CalculateEfficiency(60, 1750.0F, 1750.0F, 0.936F, 460.0F, 483.0F)), 4)
            ' Running at 1740 rpm: 0.936 x base(1740) / base(1750), base(1740) = 0.90493, base(1750) = 0.92581.
            Assert.Equal(0.9149, CDbl(cost_analysis.CalculateEfficiency(60, 1750.0F, 1740.0F, 0.936F, 460.0F, 460.0F)), 4)
        End Using
    End Sub

    <Fact>
    Public Sub CostAnalysisOfAMotor_OpensFromTheToolsMenu_TakesItsNameplate_AndGivesItsInputPowerAndYearlyEnergyCost()
        Using w As New MainWindow
            Dim motor = w.SelectNewAsset("Pump motor 50 HP")
            ' 460 V, 50 HP, 60 A, 1750 rpm, 93.6 % efficient, service factor 1.15, power factor 0.85, 60 Hz.
            Nameplate(w, motor, New Dictionary(Of Integer, Double) From {{9, 460}, {8, 50}, {10, 60}, {13, 1750}, {11, 0.936}, {12, 1.15}, {6, 0.85}, {31, 60}})
            Dim existing As Object = Nothing
            Dim voltage, efficiency, input_kw As Double
            Dim captions As New List(Of String)
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    ' From the main program's menu: Tools > Energy Cost Analysis...
                    w.Form.ConstructUIMenus()
                    w.Form.Show()
                    Dim tools = w.Form.Menu.MenuItems.Cast(Of MenuItem).First(Function(m) m.Text = "Tools")
                    tools.MenuItems.Cast(Of MenuItem).First(Function(m) m.Text = "Energy Cost Analysis...").PerformClick()
                    Dim form = w.Form.MdiChildren.First(Function(f) f.GetType.Name = "FormCostAnalysis")
                    ' The captions (labels without a data tag) read as captions, not as placeholder numbers.
                    Dim controls As New Stack(Of Control)({form})
                    While controls.Count > 0
                        Dim control = controls.Pop()
                        If TypeOf control Is Label AndAlso String.IsNullOrEmpty(CStr(control.Tag)) Then captions.Add(control.Text)
                        For Each child As Control In control.Controls
                            controls.Push(child)
                        Next
                    End While
                    existing = MainWindow.GetField(form, "CAO").ExistingAsset
                    voltage = existing.Asset.NameplateValues.Voltage
                    efficiency = existing.Asset.NameplateValues.Efficiency
                    input_kw = existing.Asset.NameplateValues.TotalInputKW
                    ' Around the clock at 0.08 per kWh, with a demand charge of 10 per kW in each of 12 months.
                    existing.EnergyProfile.HoursDay = 24
                    existing.EnergyProfile.DaysYear = 365
                    existing.EnergyProfile.EnergyPrice = 0.08
                    existing.EnergyProfile.MonthlyDemand = 10
                    existing.EnergyProfile.PeakDemandMonths = 12
                    Dim tabs As TabControl = MainWindow.Member(form, "tc_MotorReplacementTabControl")
                    tabs.SelectedTab = tabs.TabPages.Cast(Of TabPage).First(Function(p) p.Name = "tp_costanalysis")
                End Sub, Function(c, t) DialogResult.OK)
            Assert.Empty(shown)
            Assert.Contains("Motor name:", captions)
            Assert.DoesNotContain(captions, Function(t) IsNumeric(t))
            Assert.Equal(460.0, voltage)
            Assert.Equal(0.936, efficiency, 5)
            ' Input power: 50 HP x 0.746 = 37.3 kW at the shaft, / 0.936 = 39.850 kW.
            Assert.Equal(39.8504, input_kw, 3)
            ' 39.850 kW x 8760 h = 349,091 kWh x 0.08 = 27,927.27, plus 39.850 x 10 x 12 = 4,782.05.
            Assert.Equal(32709.23, CDbl(existing.Accounting.TotalAnnualEnergyCost), 1)
        End Using
    End Sub

    <Fact>
    Public Sub CostAnalysis_IsRefusedForAnAssetThatIsNoInductionMotor()
        Using w As New MainWindow
            w.SelectNewAsset("Gearbox")
            w.Form.activeSelection.asset.belmemex_as_type_id = "4"
            Dim shown = MessageBoxAnswerer.Run(Sub() w.Component("CostAnalysis").methodInterface("showcostanalysis", Nothing), Function(c, t) DialogResult.OK)
            Assert.Equal(1, shown.Count)
            Assert.StartsWith("Not an AC Induction Motor|Energy Cost Analysis is only available for AC Induction Motors", shown(0))
        End Using
    End Sub

    <Fact>
    Public Sub MissingNameplateData_IsAskedFor_AndCancellingClosesTheAnalysis()
        Using w As New MainWindow
            Dim motor = w.SelectNewAsset("Old motor")
            ' No efficiency, service factor or power factor on the nameplate.
            Nameplate(w, motor, New Dictionary(Of Integer, Double) From {{9, 460}, {8, 50}, {13, 1750}, {31, 60}})
            Dim asked As Boolean = False
            Dim screen As New FormsOnScreen
            screen.WhenShown("FormInsufficientData", Sub(ask)
                                                          asked = True
                                                          MainWindow.Member(ask, "btnCancel").PerformClick()
                                                      End Sub)
            Dim form = OpenCostAnalysis(w, screen)
            Assert.True(asked)
            Assert.True(form Is Nothing OrElse form.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub MissingNameplateData_NamesItsInputs_AndWhatIsGivenIsComputedWith()
        Using w As New MainWindow
            Dim motor = w.SelectNewAsset("Old motor")
            ' No efficiency, service factor or power factor on the nameplate: rows without a value, as the Add Asset window saves them.
            Nameplate(w, motor, New Dictionary(Of Integer, Double) From {{9, 460}, {8, 50}, {13, 1750}, {31, 60}})
            For Each id In {11, 12, 6}
                w.Exec("INSERT INTO asset_num_data (UUID, asset_UUID, an_type_code, an_db_site, an_db_id, asset_org_site, rstat_type_code) VALUES (@p0, @p1, @p2, '0000000000000000', 1, @p3, 1)",
                       Guid.NewGuid.ToString, motor, NameplateCodes(id), MainWindow.Site)
            Next
            ' A service factor picked from the list, the power factor and efficiency typed in, OK (no box shown).
            Dim captions As String = Nothing, choices As String = Nothing
            Dim screen As New FormsOnScreen
            screen.WhenShown("FormInsufficientData", Sub(ask)
                                                          captions = String.Join("|", {"Label1", "Label2", "Label3", "Label4"}.Select(Function(n) MainWindow.Member(ask, n).Text))
                                                          Dim list As ComboBox = MainWindow.Member(ask, "serviceFactorCBox")
                                                          choices = String.Join(" ", list.Items.Cast(Of Object))
                                                          list.SelectedItem = "1.15"
                                                          MainWindow.Member(ask, "tbPowerFactor").Text = "0.85"
                                                          MainWindow.Member(ask, "tbEfficiency").Text = "0.936"
                                                          MainWindow.Member(ask, "btnOK").PerformClick()
                                                      End Sub)
            Dim plate = MainWindow.GetField(OpenCostAnalysis(w, screen), "CAO").ExistingAsset.Asset.NameplateValues
            Assert.Equal("Power Factor|Service Factor|Efficiency|", captions)
            Assert.Equal("1.00 1.05 1.10 1.15 1.20 1.25 1.30 1.35 1.40 1.45 1.50", choices)
            Assert.Equal(1.15, CDbl(plate.ServiceFactor), 5)
            Assert.Equal(0.85, CDbl(plate.PowerFactor), 5)
            ' 50 HP x 0.746 = 37.3 kW at the shaft, / 0.936 = 39.850 kW input.
            Assert.Equal(39.8504, CDbl(plate.TotalInputKW), 3)
        End Using
    End Sub

    <Fact>
    Public Sub ReplacementSearch_FindsTheMotorsWithinTheGivenRanges()
        Using w As New MainWindow
            Dim spare = w.SelectNewAsset("Spare motor 60 HP")
            Nameplate(w, spare, New Dictionary(Of Integer, Double) From {{9, 460}, {8, 60}, {7, 44.8}, {10, 70}, {13, 1780}, {11, 95.0}, {12, 1.15}, {6, 0.86}, {31, 60}})
            Dim small = w.SelectNewAsset("Fan motor 10 HP")
            Nameplate(w, small, New Dictionary(Of Integer, Double) From {{9, 460}, {8, 10}, {7, 7.5}, {10, 12}, {13, 1780}})
            ' The motor to replace is the one selected last. Every listed motor has its kW and FLA: the results window stops
            ' filling at the first row without them, and the search gives its rows in no set order.
            Dim motor = w.SelectNewAsset("Pump motor 50 HP")
            Nameplate(w, motor, New Dictionary(Of Integer, Double) From {{9, 460}, {8, 50}, {7, 37.3}, {10, 60}, {13, 1750}, {11, 0.936}, {12, 1.15}, {6, 0.85}, {31, 60}})
            Dim form = OpenCostAnalysis(w, New FormsOnScreen)
            ' 50 HP plus or minus 15 HP.
            MainWindow.Member(form, "tbox_RepMtr_horsePower").Text = "50"
            MainWindow.Member(form, "tbox_HPRange").Text = "15"
            Dim shown = MessageBoxAnswerer.Run(Sub() MainWindow.Invoke(form, "btnFindAsset_Click", Nothing, EventArgs.Empty), Function(c, t) DialogResult.OK)
            Assert.Empty(shown)
            Dim results = Application.OpenForms.Cast(Of Form).Single(Function(f) f.GetType.Name = "FormSearchResults")
            Dim sheet = MainWindow.GetField(results, "ssAssetList")
            Dim names As New List(Of String)
            For r = 0 To sheet.Rows.Count - 1
                names.Add(CStr(sheet.Cells(r, 0).Text))
            Next
            Assert.Contains("Spare motor 60 HP", names)
            Assert.DoesNotContain("Fan motor 10 HP", names)

            ' Select takes the chosen motor as the replacement, with its nameplate.
            sheet.AddSelection(names.IndexOf("Spare motor 60 HP"), 0, 1, 1)
            Assert.Empty(MessageBoxAnswerer.Run(Sub() CType(MainWindow.Member(results, "Button1"), Button).PerformClick(), Function(c, t) DialogResult.OK))
            Assert.Equal(60.0, CDbl(MainWindow.GetField(form, "CAO").ReplacementAsset.Asset.NameplateValues.OutputShaftHP))
        End Using
    End Sub

    <Fact>
    Public Sub ReplacementSearch_ListsAMotorWhoseNameplateLacksKwAndFla()
        Using w As New MainWindow
            Dim spare = w.SelectNewAsset("Spare motor 55 HP")
            Nameplate(w, spare, New Dictionary(Of Integer, Double) From {{9, 460}, {8, 55}, {13, 1780}})
            Dim motor = w.SelectNewAsset("Pump motor 50 HP")
            Nameplate(w, motor, New Dictionary(Of Integer, Double) From {{9, 460}, {8, 50}, {7, 37.3}, {10, 60}, {13, 1750}, {11, 0.936}, {12, 1.15}, {6, 0.85}, {31, 60}})
            Dim form = OpenCostAnalysis(w, New FormsOnScreen)
            MainWindow.Member(form, "tbox_RepMtr_horsePower").Text = "50"
            MainWindow.Member(form, "tbox_HPRange").Text = "15"
            Assert.Empty(MessageBoxAnswerer.Run(Sub() MainWindow.Invoke(form, "btnFindAsset_Click", Nothing, EventArgs.Empty), Function(c, t) DialogResult.OK))
            Dim results = Application.OpenForms.Cast(Of Form).Single(Function(f) f.GetType.Name = "FormSearchResults")
            Dim sheet = MainWindow.GetField(results, "ssAssetList")
            Dim names As New List(Of String)
            For r = 0 To sheet.Rows.Count - 1
                names.Add(CStr(sheet.Cells(r, 0).Text))
            Next
            Assert.Contains("Spare motor 55 HP", names)
        End Using
    End Sub

    <Fact>
    Public Sub MeasuredLoad_AboveFullLoadTimesServiceFactor_IsFlagged()
        Using w As New MainWindow
            Dim motor = w.SelectNewAsset("Pump motor 50 HP")
            Nameplate(w, motor, New Dictionary(Of Integer, Double) From {{9, 460}, {8, 50}, {10, 60}, {13, 1750}, {11, 0.936}, {12, 1.15}, {6, 0.85}, {31, 60}})
            Dim form = OpenCostAnalysis(w, New FormsOnScreen)
            Dim measured = MainWindow.GetField(form, "CAO").ExistingAsset.Asset.MeasuredValues
            Dim load As Object = MainWindow.Member(form, "tboxMeasured_PercentFullLoad")
            ' Service factor 1.15: 100 % is within the rating, 110 % within the service factor, 120 % beyond it.
            Dim colours As New List(Of String)
            For Each fraction In {1.0F, 1.1F, 1.2F}
                measured.PercentFullLoad = fraction
                CObj(form).refreshAssetInformationTab(False)
                colours.Add(CStr(load.BackColor.Name))
            Next
            Assert.DoesNotContain(colours(0), {"OrangeRed", "Yellow"})
            Assert.Equal({"Yellow", "OrangeRed"}, colours.Skip(1))
        End Using
    End Sub

    <Fact>
    Public Sub PrintReport_ShowsTheCostAnalysisReportsPreview()
        Using w As New MainWindow
            Dim motor = w.SelectNewAsset("Pump motor 50 HP")
            Nameplate(w, motor, New Dictionary(Of Integer, Double) From {{9, 460}, {8, 50}, {10, 60}, {13, 1750}, {11, 0.936}, {12, 1.15}, {6, 0.85}, {31, 60}})
            Dim form = OpenCostAnalysis(w, New FormsOnScreen)
            ' At 0.08 per kWh, with a demand charge of 10 per kW in each of 12 months.
            Dim existing = MainWindow.GetField(form, "CAO").ExistingAsset
            existing.EnergyProfile.EnergyPrice = 0.08
            existing.EnergyProfile.MonthlyDemand = 10
            existing.EnergyProfile.PeakDemandMonths = 12
            Dim tabs As TabControl = MainWindow.Member(form, "tc_MotorReplacementTabControl")
            tabs.SelectedTab = tabs.TabPages.Cast(Of TabPage).First(Function(p) p.Name = "tp_costanalysis")
            Dim shown = MessageBoxAnswerer.Run(Sub() CType(MainWindow.Member(form, "btnPrintReport"), Button).PerformClick(), Function(c, t) DialogResult.OK)
            Assert.Empty(shown)
            Dim preview = Application.OpenForms.Cast(Of Form).Single(Function(f) f.GetType.Name = "FormReportPreview")
            Assert.Equal("Cost Analysis", preview.Text)
            Dim html = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".html")
            MainWindow.Member(preview, "Viewer1").Report.exportHTML(html)
            preview.Close()
            Dim printed = Net.WebUtility.HtmlDecode(File.ReadAllText(html))
            File.Delete(html)
            ' The motor and its energy figures as the Cost Analysis tab shows them (price, demand, months, kWh, charges, cost).
            Assert.Contains("Pump motor 50 HP", printed)
            Dim figures = CType(MainWindow.Member(form, "pnlExistingCostAnalysis"), Control).Controls.Cast(Of Control).Select(Function(c) c.Text).ToList()
            Assert.Contains(figures, Function(figure) figure.EndsWith("32,709.23"))
            Assert.All(figures, Sub(figure) Assert.Contains(figure, printed))
        End Using
    End Sub

    <Fact>
    Public Sub InterestRate_IsTakenAsAPercent_AndKeptWhenItsBoxIsLeft()
        Using w As New MainWindow
            Dim motor = w.SelectNewAsset("Pump motor 50 HP")
            Nameplate(w, motor, New Dictionary(Of Integer, Double) From {{9, 460}, {8, 50}, {10, 60}, {13, 1750}, {11, 0.936}, {12, 1.15}, {6, 0.85}, {31, 60}})
            Dim form = OpenCostAnalysis(w, New FormsOnScreen)
            Dim rate As TextBox = MainWindow.Member(form, "tbox_interestRate")
            rate.Text = "6"
            ' Enter takes the rate and moves on; leaving the box then reads it again as it shows.
            MainWindow.Invoke(form, "handler_COSTANALYSIS_InterestRate_TextBoxes_KeyDown", rate, New KeyEventArgs(Keys.Enter))
            MainWindow.Invoke(form, "handler_COSTANALYSIS_InterestRate_TextBoxes_Leave", rate, EventArgs.Empty)
            Assert.Equal(0.06, CDbl(MainWindow.GetField(form, "CAO").AccountingInfo.InterestRate), 6)
            Assert.Equal(FormatPercent(0.06), rate.Text)
        End Using
    End Sub

End Class
