Imports System.Data.SqlClient
Imports System.IO.Compression
Imports SqlServerStandIn
Imports UI.belmemex.ui

''' <summary>
''' A Word template report that draws an EMAX chart, in the main program behind its licence check (every registry component
''' loaded, stand-alone mode; the data layer logged in to the SQL Server stand-in): a power test of a motor in a site folder
''' calculated and saved as the power windows' Save does, a template on which the Word add-in put the Power Graph (chart 1301),
''' then Reports > Report Selection..., "Word Report Templates": the report asks component "2" for the chart of the motor's
''' last power test; the same for the Demodulation Spectrum (chart 1501) of a demodulation test run and saved as the user does.
''' </summary>
Public Class EmaxChartReportTests

    Private Const Site As String = "000003F000000001"

    Private Shared Function LoadedType(assembly As String, name As String) As Type
        Return AppDomain.CurrentDomain.GetAssemblies().Where(Function(a) a.GetName().Name = assembly).Select(Function(a) a.GetType(name)).First(Function(t) t IsNot Nothing)
    End Function

    ''' <summary>The add-in's picks and click for an EMAX test's chart, in Word's part (the add-in's example), saved as a .docx.</summary>
    Private Shared Function ChartTemplate(test As String, chart As String) As String
        Dim templates As String = Path.Combine(ReportComponent.ProgramBin, "Templates", "WordTemplates", "UserDefined")
        Directory.CreateDirectory(templates)
        Dim template As String = Path.Combine(templates, "020_emax_template.docx")
        Dim addInFolder As String = Path.Combine(ReportComponent.RepoRoot, "install", "WordAddIn")
        Dim example As Type = Reflection.Assembly.LoadFrom(Path.Combine(addInFolder, "MCEGoldAddInExample.exe")).GetTypes().Single(Function(t) t.Name = "Program")
        Dim word As Object = Activator.CreateInstance(Reflection.Assembly.LoadFrom(Path.Combine(addInFolder, "Microsoft.Office.Tools.Word.dll")).GetType("Microsoft.Office.Interop.Word.Application", True))
        Dim addIn As Object = Activator.CreateInstance(Reflection.Assembly.LoadFrom(Path.Combine(addInFolder, "MCEGoldAddIn.dll")).GetType("MCEGoldAddIn.ThisAddIn", True), word)
        Dim ribbon As Object = addIn.CreateRibbonObjects()(0)
        ribbon.RaiseLoad()
        For Each pick As String() In New String()() {({"motorTypeDropDown", "Induction Motor"}), ({"sectionTypeDropDown", "Stator"}), ({"techClassDropDown", "EMAX"}), ({"testTypeDropDown", test}),
                          ({"chartTypeDropDown", "Graph"}), ({"availableSelectionDropDown", chart})}
            example.GetMethod("Pick").Invoke(Nothing, {ribbon, pick(0), pick(1)})
        Next
        example.GetMethod("Click").Invoke(Nothing, {ribbon, "insertImgBtn"})
        example.GetMethod("SaveAsDocx").Invoke(Nothing, {word.ActiveDocument, template})
        Return template
    End Function

    <Fact>
    Public Sub WordReportOfASavedPowerTestHasThePowerGraph()
        ' The power graph: its phases' lines in the series' red.
        Using picture As Drawing.Bitmap = WordReportPicture("Power", "Power Graph", AddressOf SavePowerTest)
            Assert.True(Pixels(picture, Function(c) c.R > 180 AndAlso c.G < 100 AndAlso c.B < 100) > 50, "the picture holds no chart line")
        End Using
    End Sub

    <Fact>
    Public Sub WordReportOfASavedDemodulationTestHasItsSpectrum()
        ' The demodulation spectrum's chart (its line, axes and labels in black), not the untested motor's blank picture.
        Using picture As Drawing.Bitmap = WordReportPicture("Demodulation", "Demodulation Spectrum", AddressOf SaveDemodTest)
            Assert.True(Pixels(picture, Function(c) c.R < 60 AndAlso c.G < 60 AndAlso c.B < 60) > 500, "the picture holds no spectrum")
        End Using
    End Sub

    ''' <summary>
    ''' A template made in the designer with a chart: Report Selection, "Detailed", Create New, Design; an area clicked, Data/Picture,
    ''' the motor's Stator, Power, Graph, Power Graph, Last Test Taken, Insert (the picture drawn); File > Save Layout As. From
    ''' the saved reports' list, Preview shows the area's chart, and Print, at its print dialog, has the page it sends drawn
    ''' with the chart too (the dialog then cancelled: no printer here).
    ''' </summary>
    <Fact>
    Public Sub DesignedTemplatesChart_IsInItsPreview_AndInThePageItsPrintSends()
        Dim name As String = "Charted " & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim printed As Boolean
        Dim previewed As String = Nothing
        Dim inserted As Boolean = WithChartTemplateSaved(name,
                            Sub(window)
                                Dim listed As FarPoint.Win.Spread.SheetView = TemplateDesignerTests.SavedReports(window)
                                listed.ActiveRowIndex = Enumerable.Range(0, listed.RowCount).Single(Function(r) listed.Cells(r, 1).Text = name)
                                CType(window.Controls.Find("ButtonPreview", True).Single(), Button).PerformClick()
                                previewed = TemplateDesignerTests.PreviewText()

                                printed = PrintedPageHasChart(window)
                            End Sub)
        Assert.True(inserted, "Insert drew no chart in the area")
        ' The preview of the saved template: its area's chart (the page's one picture).
        Assert.Equal(1, Text.RegularExpressions.Regex.Matches(previewed, "<img").Count)
        Assert.True(printed, "the page the print sends has no chart")
    End Sub

    ''' <summary>
    ''' A batch report from a saved batch: the chart template saved as above (a batch template of the motor's type), then
    ''' "Batch": the type's row clicked lists the type's templates below it, the template clicked is the type's (its name in
    ''' the type's row), Preview shows its chart, and Print, at its print dialog, has the page it sends drawn with the chart.
    ''' </summary>
    <Fact>
    Public Sub SavedBatch_TheTypesTemplateChosen_IsInItsPreview_AndInThePageItsPrintSends()
        Dim name As String = "Batch " & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim previewed As String = Nothing, chosen As String = Nothing
        Dim printed As Boolean
        WithChartTemplateSaved(name,
                            Sub(window)
                                CType(window.Controls.Find("RadioButtonBatchList", True).Single(), RadioButton).Checked = True
                                ClickCell(CType(window.Controls.Find("fps2TemplateSelection", True).Single(), FarPoint.Win.Spread.FpSpread), 0, 3)
                                Dim listed = CType(window.Controls.Find("fpsTemplateSelection", True).Single(), FarPoint.Win.Spread.FpSpread)
                                ClickCell(listed, Enumerable.Range(0, listed.ActiveSheet.RowCount).Single(Function(r) listed.ActiveSheet.Cells(r, 1).Text = name), 1)
                                Dim types = CType(window.Controls.Find("fps2TemplateSelection", True).Single(), FarPoint.Win.Spread.FpSpread).ActiveSheet
                                chosen = types.Columns(4).Label & "|" & types.ColumnHeader.Cells(0, 4).Text & "|" & types.Cells(0, 4).Text
                                CType(window.Controls.Find("ButtonPreview", True).Single(), Button).PerformClick()
                                previewed = TemplateDesignerTests.PreviewText()
                                printed = PrintedPageHasChart(window)
                            End Sub)
        ' The type's row shows the chosen template's name under its header.
        Assert.Equal("Currently Selected Template|Currently Selected Template|" & name, chosen)
        Assert.Equal(1, Text.RegularExpressions.Regex.Matches(previewed, "<img").Count)
        Assert.True(printed, "the page the print sends has no chart")
    End Sub

    ''' <summary>
    ''' The chart template saved as above, then a motor without tests selected as the site navigator selects it: Preview tells
    ''' that there is no test and shows the template's page, its area's chart empty.
    ''' </summary>
    <Fact>
    Public Sub DesignedTemplatesChart_OfAnUntestedMotor_IsPreviewed()
        Dim name As String = "Untested " & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim previewed As String = Nothing
        WithChartTemplateSaved(name,
                            Sub(window)
                                Dim form As MainForm = Application.OpenForms.OfType(Of MainForm).Single()
                                Dim pdl As Object = form.getComponentRef("PDL")
                                form.activeSelection.asset.asset_UUID = NewAssetThroughPdl(pdl, "Motor 2", Site, Guid.NewGuid.ToString.ToUpper)
                                form.activeSelection.asset.name = "Motor 2"
                                form.activeSelection.assetsList = pdl.getAssetsList(Site, form.activeSelection.asset.asset_UUID)
                                Dim listed As FarPoint.Win.Spread.SheetView = TemplateDesignerTests.SavedReports(window)
                                listed.ActiveRowIndex = Enumerable.Range(0, listed.RowCount).Single(Function(r) listed.Cells(r, 1).Text = name)
                                CType(window.Controls.Find("ButtonPreview", True).Single(), Button).PerformClick()
                                previewed = TemplateDesignerTests.PreviewText()
                            End Sub, {"Data Error|No Test Available"})
        ' The preview of the template's page: its area's picture, the chart without data.
        Assert.Equal(1, Text.RegularExpressions.Regex.Matches(previewed, "<img").Count)
    End Sub

    ''' <summary>
    ''' Print: the print thread builds the report's pages, then asks for the printer; at its print dialog, True when the
    ''' page it sends is drawn with the area's chart (the dialog then cancelled: no printer here).
    ''' </summary>
    Private Shared Function PrintedPageHasChart(window As Form) As Boolean
        Dim dialog_seen, printed As Boolean
        Dim answer As New Timer With {.Interval = 200}
        AddHandler answer.Tick,
            Sub()
                Dim dialog As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Text = "Print" AndAlso f.Visible)
                If dialog Is Nothing Then Exit Sub
                answer.Stop()
                Dim forms As Object() = CType(Reflection.Assembly.LoadFrom(Path.Combine(ReportComponent.ProgramBin, "Report.dll")).GetType("Report.belmemex.report.clsFormRef", True).GetField("DesignerForms", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).GetValue(Nothing), Object())
                Dim print_page As Object = TemplateDesignerTests.DesignPage(forms.Last(Function(f) f IsNot Nothing))
                printed = print_page.Report.Document.Pages.Count > 0 AndAlso print_page.Report.Sections("Detail").Controls("Slot1").Image IsNot Nothing
                dialog_seen = True
                dialog.BeginInvoke(Sub() dialog.DialogResult = DialogResult.Cancel)
            End Sub
        answer.Start()
        CType(window.Controls.Find("ButtonPrintOnly", True).Single(), Button).PerformClick()
        Dim until = DateTime.Now.AddSeconds(30)
        Do Until dialog_seen OrElse DateTime.Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop
        Return printed
    End Function

    ''' <summary>
    ''' In the main program with the motor's saved power test (the motor as the site navigator selects it: its type's keys and
    ''' its row of the assets list), Reports > Report Selection...: the chart template saved under the name (SaveChartTemplate),
    ''' then the steps on the window; the window and its designers closed after, the templates' list put back and the saved
    ''' template deleted. True when Insert drew the chart. The messages shown on the way, but Save Report's: boxes (none when not given).
    ''' </summary>
    Private Shared Function WithChartTemplateSaved(name As String, steps As Action(Of Form), Optional boxes As String() = Nothing) As Boolean
        Dim definitions As String = TemplateDesignerTests.TemplatesList()
        Dim inserted As Boolean
        Try
            InProgramWithSavedTest(AddressOf SavePowerTest,
                Sub(form)
                    form.activeSelection.asset.as_type_code = "1"
                    form.activeSelection.asset.as_db_site = "BELMEMEX"
                    form.activeSelection.asset.as_db_id = "1"
                    form.activeSelection.assetsList = form.getComponentRef("PDL").getAssetsList(Site, form.activeSelection.asset.asset_UUID)
                    Dim shown = MessageBoxAnswerer.Run(
                        Sub()
                            Dim window As Form = ReportSelection(form)
                            Try
                                inserted = SaveChartTemplate(window, name)
                                steps(window)
                            Finally
                                TemplateDesignerTests.CloseWithItsDesigners(window)
                            End Try
                        End Sub,
                        Function(caption, text) If(caption = "Save Report", DialogResult.No, DialogResult.OK))
                    Assert.Equal(If(boxes, {}), shown.Where(Function(m) Not m.StartsWith("Save Report|")).ToArray())
                End Sub)
        Finally
            TemplateDesignerTests.PutBackTemplatesList(definitions, name)
        End Try
        Return inserted
    End Function

    ''' <summary>The main program shown, its Reports > Report Selection...: the window it opens.</summary>
    Friend Shared Function ReportSelection(form As MainForm) As Form
        form.Show()
        form.getComponentRef("Report").methodInterface("showreportselection", Nothing)
        Return Application.OpenForms.Cast(Of Form).Single(Function(f) f.GetType.Name = "ReportSelection")
    End Function

    ''' <summary>A left click on the grid's cell, as the mouse gives it.</summary>
    Private Shared Sub ClickCell(spread As FarPoint.Win.Spread.FpSpread, row As Integer, column As Integer)
        Assert.True(spread.Visible AndAlso spread.Enabled, spread.Name & " is not shown")
        Dim flags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
        Dim cell = CType(GetType(FarPoint.Win.Spread.FpSpread).GetMethod("CellRect", flags).Invoke(spread, {row, column}), Drawing.Rectangle)
        GetType(FarPoint.Win.Spread.FpSpread).GetMethod("OnMouseDown", flags).Invoke(spread, {New MouseEventArgs(MouseButtons.Left, 1, cell.X + 2, cell.Y + 2, 0)})
    End Sub

    ''' <summary>
    ''' In Report Selection's "Detailed": Create New (one area), Design; the area clicked, Data/Picture, the motor's Stator,
    ''' Power, Graph, Power Graph, Last Test Taken, Insert; File > Save Layout As under the name. True when Insert drew the chart.
    ''' </summary>
    Private Shared Function SaveChartTemplate(window As Form, name As String) As Boolean
        Dim designer As Form = TemplateDesignerTests.DesignNew(window, "10")
        Dim page As Object = TemplateDesignerTests.DesignPage(designer)
        TemplateDesignerTests.ClickArea(page, "ShapeBorder_Slot1")
        CType(designer.Controls.Find("RadioButtonType2", True).Single(), RadioButton).Checked = True
        For Each pick In {({"ComboBoxSection", "Stator"}), ({"ComboBoxTest", "Power"}), ({"ComboBoxType", "Graph"}), ({"ComboBoxAvailable", "Power Graph"}), ({"ComboBoxDate", "Last Test Taken"})}
            Dim box = CType(designer.Controls.Find(pick(0), True).Single(), ComboBox)
            box.SelectedIndex = box.Items.Cast(Of Object).ToList().FindIndex(Function(i) CStr(CallByName(i, "Text", CallType.Get)) = pick(1))
        Next
        TemplateDesignerTests.ClickLink(designer, "LinkLabelInsertObject")
        Dim drawn As Boolean = page.Report.Sections("Detail").Controls("Slot1").Image IsNot Nothing
        TemplateDesignerTests.SaveLayoutAs(designer, name)
        designer.Close()
        Return drawn
    End Function

    Private Shared Function Pixels(picture As Drawing.Bitmap, counted As Func(Of Drawing.Color, Boolean)) As Integer
        For x = 0 To picture.Width - 1
            For y = 0 To picture.Height - 1
                If counted(picture.GetPixel(x, y)) Then Pixels += 1
            Next
        Next
    End Function

    ''' <summary>The motor's Word template report with the add-in's chart of the test save stores: its picture, not the placeholder.</summary>
    Private Shared Function WordReportPicture(test As String, chart As String, save As Action(Of MainForm, String, Action(Of String, Object()))) As Drawing.Bitmap
        Dim template As String = ChartTemplate(test, chart)
        Dim placeholder As Byte()
        Using package As ZipArchive = ZipFile.OpenRead(template), stream As New MemoryStream()
            package.Entries.Single(Function(e) e.FullName.EndsWith(".png")).Open().CopyTo(stream)
            placeholder = stream.ToArray()
        End Using
        Dim saved As String = Path.Combine(Path.GetTempPath(), "021_word_report_" & test & ".docx")
        If File.Exists(saved) Then File.Delete(saved)
        InProgramWithSavedTest(save,
            Sub(form)
                Try
                    ' The Word template report of the motor, from the main program's menu command.
                    Dim shown = MessageBoxAnswerer.Run(Sub() WordTemplateTests.CreateReportIn(ReportSelection(form), template, saved, Sub() Return), Function(caption, text) DialogResult.No)
                    Assert.Equal({"Report Saved|View Report?"}, shown)
                Finally
                    File.Delete(template)
                End Try
            End Sub)

        Using package As ZipArchive = ZipFile.OpenRead(saved), stream As New MemoryStream()
            package.Entries.Single(Function(e) e.FullName.EndsWith(".png")).Open().CopyTo(stream)
            Assert.NotEqual(placeholder, stream.ToArray())
            Return New Drawing.Bitmap(New MemoryStream(stream.ToArray()))
        End Using
    End Function

    ''' <summary>
    ''' The main program behind its licence check (every registry component loaded, stand-alone mode; the data layer logged
    ''' in to the SQL Server stand-in) with a motor in a site folder and the test save stores, selected; then run, the
    ''' program closed after it.
    ''' </summary>
    Private Shared Sub InProgramWithSavedTest(save As Action(Of MainForm, String, Action(Of String, Object())), run As Action(Of MainForm))
        Using server As New StandInFixture
            server.CreateDatabaseWithSchema("report_emax_chart")
            Dim exec As Action(Of String, Object()) = Sub(sql As String, args As Object()) StandInScalar(server, "report_emax_chart", sql, args)
            exec("insert into site (site_code, user_tag_ident, rstat_type_code) values (@site, 'Plant', 1)", {"@site", Site})
            Dim form As MainForm = NewMainForm()
            LoadComponents(form)
            PassCheck(form, Global.belmemex.util.AppMode.StandAlone)
            SetField(form, "_openformdata", New OpenFormData(form))
            form.activeSelection.agent.agent_uuid = Guid.NewGuid.ToString
            form.activeSelection.agent.agent_org_site = Site
            form.activeSelection.site.site_code = Site
            ' The program's step after the login that hands its data layer the signed-in agent.
            Invoke(form, "InitializeLocalPdo", Global.belmemex.util.AppMode.StandAlone, Nothing)
            Dim pdl As Object = form.getComponentRef("PDL")
            pdl.inititializePDO(Global.belmemex.util.AppMode.NetworkDesktop, Nothing, Nothing, ProgramFolder, StandInToken(server, "report_emax_chart"))
            form.activeSelection.belmemexLogonSiteList = pdl.getSitesList()
            form.ReloadPreferences()

            ' The motor in the site folder.
            Dim uuid As String = NewAssetThroughPdl(pdl, "Motor 1", Site, Guid.NewGuid.ToString.ToUpper)
            Dim selection = form.activeSelection
            selection.nodeType = "asset"
            selection.setSingleSelectMode()
            selection.asset.asset_UUID = uuid
            selection.asset.asset_org_site = Site
            selection.asset.name = "Motor 1"
            selection.asset.belmemex_as_type_id = 1
            selection.asset.belmemex_as_type_name = "Induction Motor"

            save(form, uuid, exec)
            Try
                run(form)
            Finally
                CloseProgram(form)
            End Try
        End Using
    End Sub

    Private Shared Sub SavePowerTest(form As MainForm, uuid As String, exec As Action(Of String, Object()))
        ' A power test captured at 120 V and 10 A lagging 30 degrees a phase (counts of 0.1 V and 0.01 A), calculated and saved.
        Dim refs As Object = GetType(Global.belmemex.util.AppMode).Assembly.GetType("ReferenceObjects", True).GetMethod("CreateReferenceObject").Invoke(Nothing, {form})
        Dim testTemplate As DataSet = refs.Pdo.getBelmeMexTestTemplate("13", "1", uuid, Site)
        Dim atd As Object = Activator.CreateInstance(LoadedType("ZenroLin.belmemex", "ZenroLin.belmemex.emax.ActiveTestData"))
        Const samples As Integer = 4096, samples_a_cycle As Integer = 128
        Dim raw(samples * 6 - 1) As Integer
        For n = 0 To samples - 1
            For p = 0 To 2
                Dim angle = 2 * Math.PI * n / samples_a_cycle - p * 2 * Math.PI / 3
                raw(n * 6 + 2 * p) = CInt(Math.Round(1200 * Math.Sqrt(2) * Math.Cos(angle)))
                raw(n * 6 + 2 * p + 1) = CInt(Math.Round(1000 * Math.Sqrt(2) * Math.Cos(angle - Math.PI / 6)))
            Next
        Next
        With atd.power
            .RawData = raw
            .SampNum = samples
            .SampFreq = CSng(samples_a_cycle * 60)
            .CarrierFreq = 60
            .VoltageScaleFactorA = 10 : .VoltageScaleFactorB = 10 : .VoltageScaleFactorC = 10
            .CurrentScaleFactorA = 100 : .CurrentScaleFactorB = 100 : .CurrentScaleFactorC = 100
            .CurrentTransformer = 1
            .PotentialTransformer = 1
            .BelmemexTechTypeId = 2
            .ProbeSetting = 1
        End With
        atd.com.defProbeSetting = 1
        Dim summary As New DataSet
        summary.Tables.Add("q_belmemex_as_sum").Columns.AddRange({New DataColumn("eu_db_site"), New DataColumn("eu_db_id"), New DataColumn("belmemex_as_nc_type_id"), New DataColumn("data_value")})
        atd.com.m_AssetSummary = summary
        atd.com.m_AssetTypeID = "3"
        atd.setUiRef(form)
        atd.setpdoRef(refs.Pdo)
        atd.com.m_TestDataTemplate = testTemplate
        atd.com.m_AssetUUID = uuid
        atd.com.m_AssetOrgSite = Site
        atd.com.m_BelmemexAssetSectionId = "1"
        atd.com.m_TestTypeId = 13
        atd.com.m_BelmemexTechClassId = 2
        atd.com.m_GMTTestDateTime = "2026-12-14 20:00:00"
        Assert.True(Activator.CreateInstance(LoadedType("Emax.belmemex.emax", "Emax.belmemex.emax.calculations.Power"), refs, atd).CalcPower(True, CShort(1)), "calculated")
        Dim save As Object = Activator.CreateInstance(LoadedType("Emax.belmemex.emax", "Emax.belmemex.emax.SavePowerData"), atd)
        save.FillPowerTestEventNumData(testTemplate, atd.com.m_GMTTestDateTime, uuid, Site)
        save.FillPowerScalarData(testTemplate)
        Dim savedTest As Boolean
        Dim boxes = MessageBoxAnswerer.Run(Sub() savedTest = save.Save(), Function(caption, text) DialogResult.OK)
        Assert.True(savedTest, "saved " & String.Join(" / ", boxes))
    End Sub

    ''' <summary>
    ''' A demodulation test as the user runs it (019's test selection on the P-series board's stand-in, then File > Save Test
    ''' Data), with its set-up (probe 1, a 60 Hz line, a CT of 1) and the nameplate (60 Hz, 1770 rpm, 25 A full load).
    ''' </summary>
    Private Shared Sub SaveDemodTest(form As MainForm, uuid As String, exec As Action(Of String, Object()))
        ' What the licence check gives a P-series EMAX (emax.Modular 0) of board type 214.
        form.activeSelection.TechComponent = New DataSet
        form.activeSelection.TechComponent.Tables.Add("emax").Columns.Add("Modular", GetType(Integer))
        form.activeSelection.TechComponent.Tables(0).Rows.Add(0)
        form.activeSelection.AppSecurity = New DataSet
        form.activeSelection.AppSecurity.Tables.Add("emax").Columns.Add("BoardType", GetType(Integer))
        form.activeSelection.AppSecurity.Tables(0).Rows.Add(214)
        form.activeSelection.isPractice = CByte(0)
        exec("insert into ts_probe (UUID, probe_id, asset_org_site, test_type_id, belmemex_as_sect_id, belmemex_tech_class_id, rstat_type_code, asset_UUID) values (newid(), 1, @site, 15, 1, 2, 1, @asset)", {"@asset", New Guid(uuid), "@site", Site})
        For Each item In {({18, 60}), ({19, 1})}
            exec("insert into ts_asset_num_data (UUID, ts_id, asset_UUID, data_value, asset_org_site, rstat_type_code) values (newid(), @ts, @asset, @value, @site, 1)", {"@ts", item(0), "@asset", New Guid(uuid), "@value", item(1), "@site", Site})
        Next
        ' Its nameplate as edited: line frequency (code 4), speed (123) and full-load amps (115).
        For Each item In {({4, 60}), ({123, 1770}), ({115, 25})}
            exec("update asset_num_data set data_value = @value where asset_UUID = @asset and an_type_code = @code", {"@code", item(0), "@value", item(1), "@asset", New Guid(uuid)})
        Next
        form.activeSelection.asset.as_type_code = "1"
        form.activeSelection.test.belmemex_as_sect_id = "1"
        form.activeSelection.test.test_type_id = "15"
        form.activeSelection.test.test_name = "Demodulation"
        Dim emax As Object = form.getComponentRef("2")
        emax.loadConfigEmaxXml()
        Dim setup As DataSet = form.getComponentRef("PDL").getTestSetupDatasetByAsset(Site, uuid)
        setup.AcceptChanges()
        Using window As New Form
            Dim boxes = MessageBoxAnswerer.Run(
                Sub()
                    Dim panel As Object = emax.testSelection()
                    window.Controls.Add(panel.PanelMain)
                    panel.forminitialize(form, setup)
                    emax.methodInterface(emax.getMethodName("Test", "15"), New Object)
                    Dim spectrum As Object = form.MdiChildren.Concat(Application.OpenForms.Cast(Of Form)).First(Function(f) f.GetType.Name = "FormDemodSpectrum")
                    spectrum.SaveTestDataMenu.PerformClick()
                    spectrum.Close()
                End Sub,
                Function(caption, text) If(caption = "Compose Message", DialogResult.No, DialogResult.OK),
                Sub(speed_warning)
                    ' The speed check asks which speed to take: the pole pass speed.
                    If speed_warning.GetType.Name <> "FormDemodAutoSpeedWarning" Then Return
                    speed_warning.GetType.GetMethod("chkSpeedFromFP_Click", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).Invoke(speed_warning, {Nothing, EventArgs.Empty})
                    CType(speed_warning.Controls.Find("cmdAccept", True).Single, Button).PerformClick()
                End Sub)
            Assert.Equal({"Data Saved|Save Complete!", "Compose Message|Do you want to compose a message for this test?"}, boxes)
        End Using
    End Sub

End Class
