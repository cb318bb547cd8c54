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
End Class
