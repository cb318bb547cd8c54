''' <summary>
''' The one-page report of an EMAX result window: the eccentricity test's spectrum window, as EmaxInterface.RunEccenTest
''' shows it after the capture, File > Print Preview through the report component the main program hands on.
''' </summary>
Public Class ReportPrintTests
    Private Shared ReadOnly Test As Type = ProgramComponents.LibraryType("Emax.belmemex.emax", "Emax.belmemex.emax.ClsTest")
    Private Shared ReadOnly EccentricityCalculation As Type = ProgramComponents.LibraryType("Emax.belmemex.emax", "Emax.belmemex.emax.calculations.Eccen")
    Private Shared ReadOnly TestData As Type = ProgramComponents.LibraryType("ZenroLin.belmemex", "ZenroLin.belmemex.emax.ActiveTestData")
    Private Shared ReadOnly Initializer As Type = ProgramComponents.LibraryType("Emax.belmemex.emax", "Emax.belmemex.emax.FormInitializer")

    <Fact>
    Public Sub EccentricitySpectrum_PrintPreview_ShowsTheReportWithTheChart()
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

            Dim spectrum As Form = Nothing
            Dim boxes = MessageBoxAnswerer.Run(Sub()
                                                   spectrum = Initializer.GetMethod("InitForm").Invoke(Nothing, {atd, "EccenSpectrum"})
                                                   spectrum.Show()
                                                   Dim file As ToolStripMenuItem = spectrum.Controls.OfType(Of MenuStrip)().First().Items(0)
                                                   file.DropDownItems.Cast(Of ToolStripItem).Single(Function(i) i.Text = "Print Preview").PerformClick()
                                               End Sub, Function(caption, text) DialogResult.OK)
            Assert.Empty(boxes)
            Dim preview As Form = Application.OpenForms.Cast(Of Form).Last(Function(f) f.GetType().Name = "FormReportPreview")
            Try
                Dim report As Object = CallByName(preview, "Report", CallType.Get)
                Assert.True(report.Document.Pages.Count > 0)
                ' The window's chart is drawn in the report's chart picture: more than one colour in it.
                Dim chart As Drawing.Bitmap = New Drawing.Bitmap(CType(report.ImageXY, Drawing.Image))
                Dim colours As New HashSet(Of Integer)
                For x = 0 To chart.Width - 1 Step 4
                    For y = 0 To chart.Height - 1 Step 4
                        colours.Add(chart.GetPixel(x, y).ToArgb())
                    Next
                Next
                Assert.True(colours.Count > 2)
            Finally
                preview.Close()
                For Each form In program.Form.MdiChildren
                    form.Close()
                Next
            End Try
        End Using
    End Sub
End Class
