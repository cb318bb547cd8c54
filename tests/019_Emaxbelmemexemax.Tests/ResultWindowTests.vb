''' <summary>
''' The result windows of a test other than the power test, as EmaxInterface.RunEccenTest shows them after the capture:
''' an eccentricity test captured on the P-series board's stand-in with the main program behind the licence check,
''' its start window (InitForm "EccenSpectrum") and the other windows its View menu offers (Req\FormControlDef.xml).
''' </summary>
Public Class ResultWindowTests
    Private Shared ReadOnly Test As Type = ProgramComponents.LibraryType("Emax.belmemex.emax", "Emax.belmemex.emax.ClsTest")
    Private Shared ReadOnly EccentricityCalculation As Type = ProgramComponents.LibraryType("Emax.belmemex.emax", "Emax.belmemex.emax.calculations.Eccen")
    Private Shared ReadOnly TestData As Type = ProgramComponents.LibraryType("ZenroLin.belmemex", "ZenroLin.belmemex.emax.ActiveTestData")
    Private Shared ReadOnly Initializer As Type = ProgramComponents.LibraryType("Emax.belmemex.emax", "Emax.belmemex.emax.FormInitializer")

    <Fact>
    Public Sub EccentricityTest_OpensOnItsSpectrum_AndItsViewMenuOpensTheTimeDomain()
        Using program As New ProgramBehindTheCheck
            Dim refs As Object = ProgramComponents.LibraryType("belmemex.util", "ReferenceObjects").GetMethod("CreateReferenceObject").Invoke(Nothing, {program.Form})
            Dim atd As Object = Activator.CreateInstance(TestData)
            atd.setUiRef(program.Form)
            atd.assemblyLocation = ProgramFixture.ProgramFolder
            atd.setpdoRef(program.Pdl)
            atd.com.controlDefTestName = "Eccentricity"
            atd.com.m_TestTypeId = 11
            atd.com.m_AssetSummary = ProgramComponents.OneRow("q_belmemex_as_sum", "eu_db_site", "", "eu_db_id", "", "belmemex_as_nc_type_id", "", "data_value", "")
            With atd.eccen
                .CarrierFreq = 60
                .CurrentScaleFactorA = 100 : .CurrentScaleFactorB = 100 : .CurrentScaleFactorC = 100
                .CurrentTransformer = 1
                .WindowsFunction = CShort(0)
            End With
            Assert.True(Activator.CreateInstance(Test, refs).EccenCurrentCapture(atd))
            Assert.True(Activator.CreateInstance(EccentricityCalculation, refs, atd).CalcSpectrum(False, True))

            Dim spectrum As Object = Nothing
            Dim boxes = MessageBoxAnswerer.Run(Sub()
                                                   spectrum = Initializer.GetMethod("InitForm").Invoke(Nothing, {atd, "EccenSpectrum"})
                                                   spectrum.Show()
                                               End Sub, Function(caption, text) DialogResult.OK)
            Assert.Empty(boxes)
            ' Its View menu offers the test's other window, and opens it.
            Dim view As ToolStripMenuItem = spectrum.viewMenu
            Assert.Equal({"Time Domain"}, view.DropDownItems.Cast(Of ToolStripItem).Select(Function(i) i.Text).ToArray)
            boxes = MessageBoxAnswerer.Run(Sub() view.DropDownItems(0).PerformClick(), Function(caption, text) DialogResult.OK)
            Assert.Empty(boxes)
            Assert.Equal({"FormEccenSpectrum", "FormEccenTD"}, program.Form.MdiChildren.Select(Function(f) f.GetType.Name).OrderBy(Function(n) n).ToArray)
            For Each form In program.Form.MdiChildren
                form.Close()
            Next
        End Using
    End Sub

    ''' <summary>Y of a window's chart series at X (the window's group: its test data's chGroup_Prm).</summary>
    Private Shared Function ChartValue(window As Form, group As Object, series As Integer, x As Double) As Double
        Dim s As Object = CType(window.Controls.Find("chart", True).First, Object).ChartGroups(CInt(group.chGroup_Prm)).ChartData.SeriesList(series)
        Dim xs = CType(s.X, IEnumerable).Cast(Of Object).Select(Function(v) CDbl(v)).ToList
        Return CDbl(CType(s.Y, IEnumerable).Cast(Of Object).ElementAt(xs.FindIndex(Function(f) Math.Abs(f - x) < 0.01)))
    End Function

    <Fact>
    Public Sub PowerTest_ItsVCFftAndHarmonicsWindows_ShowTheBoardsSignal()
        Using program As New ProgramBehindTheCheck
            Dim refs As Object = ProgramComponents.LibraryType("belmemex.util", "ReferenceObjects").GetMethod("CreateReferenceObject").Invoke(Nothing, {program.Form})
            ' The probe list the main program reads after the login.
            program.Form.activeSelection.dsServerProbes = program.Pdl.getTestProbeDataset()
            Dim atd As Object = PowerTestTests.CapturedPowerTest()
            atd.power.RawData = Nothing
            atd.setUiRef(program.Form)
            atd.assemblyLocation = ProgramFixture.ProgramFolder
            atd.setpdoRef(program.Pdl)
            atd.com.controlDefTestName = "Power"
            atd.com.m_TestTypeId = 13
            Assert.True(Activator.CreateInstance(Test, refs).PowerCapture(atd, CShort(1)))
            Assert.True(Activator.CreateInstance(ProgramComponents.LibraryType("Emax.belmemex.emax", "Emax.belmemex.emax.calculations.Power"), refs, atd).CalcPower(True, CShort(1)))
            Dim windows As New Dictionary(Of String, Form)
            Assert.Empty(MessageBoxAnswerer.Run(Sub()
                                                    For Each name In {"PowerVCFFT", "PowerVCHarmonics", "PowerPowerHarmonics"}
                                                        windows(name) = Initializer.GetMethod("InitForm").Invoke(Nothing, {atd, name})
                                                        windows(name).Show()
                                                    Next
                                                End Sub, Function(caption, text) DialogResult.OK))
            ' The board's motor: 20 A a phase (28.3 A peak at 60 Hz on the V/C FFT, shown Linear) with a 3 % 5th harmonic,
            ' 460 V line to line lagging 25 degrees: 265.6 V x 20 A x cos 25 = 4.81 kW a phase at the fundamental.
            CType(windows("PowerVCFFT").Controls.Find("optLinear", True).First, RadioButton).Checked = True
            Assert.Equal(20 * Math.Sqrt(2), ChartValue(windows("PowerVCFFT"), atd.power.vc_FFT, 0, 60), 1)
            Assert.Equal(3.0, ChartValue(windows("PowerVCHarmonics"), atd.power.vc_Harm, 0, 5), 1)
            Assert.Equal(4.81, ChartValue(windows("PowerPowerHarmonics"), atd.power.pw_Harm, 0, 1), 1)
            ' Redrawn after a correction (Options, Correct Displayed Data), they keep kW and percent.
            CType(windows("PowerPowerHarmonics"), Object).DisplayChanged()
            CType(windows("PowerVCHarmonics"), Object).DisplayChanged()
            Assert.Equal(4.81, ChartValue(windows("PowerPowerHarmonics"), atd.power.pw_Harm, 0, 1), 1)
            Assert.Equal(3.0, ChartValue(windows("PowerVCHarmonics"), atd.power.vc_Harm, 0, 5), 1)
            ' The simplified windows, as 025's PowerFormRepository opens them, redrawn the same; the Power FFT's
            ' phase 1 at twice the line frequency: 265.6 V x 20 A = 5.31 kW.
            Assert.Empty(MessageBoxAnswerer.Run(Sub()
                                                    For Each name In {"PowerHarmonicsForm", "VCHarmonicsForm", "PowerFFTForm"}
                                                        windows(name) = Activator.CreateInstance(ProgramComponents.LibraryType("Emax.belmemex.emax", "Emax.belmemex.emax." & name), refs, atd)
                                                        CType(windows(name), Object).FormInitialize()
                                                        CType(windows(name), Object).DisplayChanged()
                                                    Next
                                                End Sub, Function(caption, text) DialogResult.OK))
            Assert.Equal(4.81, ChartValue(windows("PowerHarmonicsForm"), atd.power.pw_Harm, 0, 1), 1)
            Assert.Equal(3.0, ChartValue(windows("VCHarmonicsForm"), atd.power.vc_Harm, 0, 5), 1)
            Assert.Equal(5.31, ChartValue(windows("PowerFFTForm"), atd.power.Pw_FFT, 0, 120), 1)
            For Each form In program.Form.MdiChildren
                form.Close()
            Next
        End Using
    End Sub
End Class
