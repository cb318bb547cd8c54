''' <summary>
''' A demodulation test started as the user starts it from the test selection, with the main program behind the licence
''' check (a P-series EMAX) on the SQL Server stand-in: component "2"'s set-up panel is shown for the motor's
''' demodulation test, its Test runs the command the EMAX test list gives test type 15 (Req\emaxComp.xml), which
''' captures on the P-series board's stand-in, calculates the demodulated spectrum and opens it in the demodulation
''' spectrum window, whose File > Save Test Data saves it through the data layer.
''' </summary>
Public Class DemodTestTests

    <Fact>
    Public Sub DemodulationTest_FromTheTestSelection_IsCapturedShownAndSaved()
        Using program As New ProgramBehindTheCheck
            ' A motor in a folder of the site, with its measurement locations.
            Dim uuid = NewAssetThroughPdl(program.Pdl, "Motor 15", ProgramBehindTheCheck.SiteCode, Guid.NewGuid.ToString.ToUpper)
            ' Its demodulation test's set-up (test type 15): probe 1, a 60 Hz line, a CT of 1 (set-up items 18 and 19).
            program.Exec("insert into ts_probe (UUID, probe_id, asset_org_site, test_type_id, belmemex_as_sect_id, belmemex_tech_class_id, rstat_type_code, asset_UUID) values (newid(), 1, @site, 15, 1, 2, 1, @asset)",
                         "@asset", New Guid(uuid), "@site", ProgramBehindTheCheck.SiteCode)
            For Each item In {({18, 60}), ({19, 1})}
                program.Exec("insert into ts_asset_num_data (UUID, ts_id, asset_UUID, data_value, asset_org_site, rstat_type_code) values (newid(), @ts, @asset, @value, @site, 1)",
                             "@ts", item(0), "@asset", New Guid(uuid), "@value", item(1), "@site", ProgramBehindTheCheck.SiteCode)
            Next
            AddNameplate(program, uuid)
            ' The motor as the site navigator selects it and its demodulation test as the test selection selects it.
            With program.Form.activeSelection
                .asset.asset_UUID = uuid
                .asset.asset_org_site = ProgramBehindTheCheck.SiteCode
                .asset.belmemex_as_type_id = "1"
                .asset.as_type_code = "1"
                .test.belmemex_as_sect_id = "1"
                .test.test_type_id = "15"
                .test.test_name = "Demodulation"
            End With
            Dim emax As Object = program.Emax
            ' The test list's row of the demodulation test (QueryTestTech.get_test_name_List).
            emax.loadConfigEmaxXml()
            Dim command As String = emax.getMethodName("Test", "15")
            Assert.Equal("testdemod", command)

            ' The set-up panel as the test selection shows it (setTestPanel), then its Test (testButtonClick).
            Dim setup As DataSet = program.Pdl.getTestSetupDatasetByAsset(ProgramBehindTheCheck.SiteCode, uuid)
            setup.AcceptChanges()
            Dim window As New Form
            Dim boxes = MessageBoxAnswerer.Run(
                Sub()
                    Dim panel As Object = emax.testSelection()
                    window.Controls.Add(panel.PanelMain)
                    panel.forminitialize(program.Form, setup)
                    emax.methodInterface(command, New Object)
                End Sub,
                Function(caption, text) DialogResult.OK,
                Sub(dialog)
                    ' The speed verification (the spectrum's speed line is lost in the noise): the pole pass speed taken.
                    If dialog.GetType.Name <> "FormDemodAutoSpeedWarning" Then Return
                    ProgramBehindTheCheck.Invoke(dialog, "chkSpeedFromFP_Click", Nothing, EventArgs.Empty)
                    CType(dialog.Controls.Find("cmdAccept", True).Single, Button).PerformClick()
                End Sub)
            Assert.Empty(boxes)
            Dim spectrum As Form = program.Form.MdiChildren.Concat(Application.OpenForms.Cast(Of Form)).First(Function(f) f.GetType.Name = "FormDemodSpectrum")
            Dim atd As Object = CType(spectrum, Object).GetActiveTestData()
            ' Its nameplate panel: the motor's items, each by its name with its value and unit.
            Dim plate As Object = CType(CType(spectrum.Controls.Find("PanelNamePlate", True).Single, Panel).Controls(0).Controls(0), Object).ActiveSheet
            Dim lines = Enumerable.Range(0, CInt(plate.RowCount)).Select(Function(r) CStr(plate.Cells(r, 0).Text) & "=" & CStr(plate.Cells(r, 1).Text)).ToArray
            Assert.Equal({"Horsepower=", "Voltage=", "Full Load Amps=20 A", "Speed=1770 RPM", "Line Frequency=60 Hz", "Kilowatts=", "Efficiency=", "Power Factor=", "Service Factor=", "Rotor Bars="}, lines)
            ' A click on the spectrum puts its cursor there: the cursor's values are shown.
            Dim chart As Control = spectrum.Controls.Find("chart", True).Single
            GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(chart, {New MouseEventArgs(MouseButtons.Left, 1, chart.Width \ 2, chart.Height \ 2, 0)})
            Dim cursor As Object = CType(spectrum.Controls.Find("GridCursor", True).Single, Object).ActiveSheet
            Dim shown = {"V Cursor Hz", "V Cursor RPM", "V Cursor Amp", "Pole Pass", "Mechanical", "Reflected"}.Select(Function(name) Enumerable.Range(0, CInt(cursor.RowCount)).Single(Function(r) CStr(cursor.Cells(r, 0).Text) = name))
            Assert.All(shown, Sub(r) Assert.NotEqual("", CStr(cursor.Cells(r, 1).Text)))
            ' Add band: the band alarm dialog opens on a band centred at the cursor with the spectrum's peak there (was a
            ' center of Infinity and empty boxes, and OK added nothing); named and given its levels, it joins the bands.
            Dim cursor_hz As String = CStr(cursor.Cells(shown.First, 1).Text), center As String = "", peak_freq As String = ""
            Assert.Empty(MessageBoxAnswerer.Run(Sub() ProgramBehindTheCheck.Invoke(spectrum, "cmdAddband_Click", Nothing, EventArgs.Empty),
                Function(caption, text) DialogResult.OK,
                Sub(dialog)
                    If dialog.GetType.Name <> "formBandAlarms" Then Return
                    center = dialog.Controls.Find("txtCenter", True).Single.Text
                    peak_freq = dialog.Controls.Find("lblPeakFreqVal", True).Single.Text
                    dialog.Controls.Find("txtName", True).Single.Text = "My band"
                    dialog.Controls.Find("txtAlarm", True).Single.Text = "0.5"
                    dialog.Controls.Find("txtAlert", True).Single.Text = "0.3"
                    CType(dialog.Controls.Find("cmdOK", True).Single, Button).PerformClick()
                End Sub))
            Assert.Equal(CDbl(cursor_hz), CDbl(center), 1)
            Assert.InRange(CDbl(peak_freq), CDbl(center) - 0.1, CDbl(center) + 0.1)
            ' The capture the spectrum was demodulated from (Req\EmaxDef.xml: 262144 samples, 64 a line cycle).
            Assert.Equal(262144, CInt(atd.demod.SampNum))
            Assert.Equal(3840.0F, CSng(atd.demod.SampFreq))
            ' The board's motor: 20 A (2000 counts over the probe's 100 a count, Req\EmaxCal.xml) with a 1 % ripple at twice
            ' the slip frequency (2 Hz, the pole pass frequency at 1770 rpm), at full load; its verified speed, 1770 rpm.
            Assert.InRange(CSng(atd.demod.CurrentRMS_1), 19.9, 20.1)
            Assert.InRange(CSng(atd.demod.PctFLA), 99, 101)
            Assert.InRange(CSng(atd.demod.Speed), 1769, 1771)
            ' The load varies by the ripple: 1 % at most, 2/pi % on average.
            ' The load varies by the ripple: 2/pi % on average. The spectrum's line above 0.5 Hz is the ripple's, at 2 Hz.
            Assert.InRange(CSng(atd.demod.LoadVar), 0.6, 0.67)
            Dim x As Single(,) = atd.demod.m_xPointData
            Dim y As Single() = atd.demod.DemodData
            Dim peak = Enumerable.Range(0, y.Length).Where(Function(i) x(0, i) > 0.5).OrderByDescending(Function(i) y(i)).First()
            Assert.InRange(x(0, peak), 1.95, 2.05)

            ' File > Save Test Data: the test, its values (the load variation among them) and its spectrum are stored
            ' through the data layer; no message is composed.
            Dim save_item As ToolStripMenuItem = CType(spectrum, Object).SaveTestDataMenu
            Assert.Equal("Save Test Data", save_item.Text)
            boxes = MessageBoxAnswerer.Run(Sub() save_item.PerformClick(),
                                           Function(caption, text) If(caption = "Compose Message", DialogResult.No, DialogResult.OK))
            Assert.Equal({"Data Saved|Save Complete!", "Compose Message|Do you want to compose a message for this test?"}, boxes)
            Assert.Equal(1, CInt(program.Scalar("select count(*) from belmemex_test_event where asset_UUID = @asset and test_type_id = 15", "@asset", New Guid(uuid))))
            Assert.Equal(CDbl(atd.demod.LoadVar), CDbl(program.Scalar("select d.data_value from mevent_num_data d inner join meas_location l on d.meas_loc_UUID = l.UUID where l.asset_UUID = @asset and l.lc_belmemex_mloc_id = 95", "@asset", New Guid(uuid))), 4)
            Assert.Equal(1, CInt(program.Scalar("select count(*) from belmemex_sp_raw_data r inner join meas_location l on r.meas_loc_UUID = l.UUID where l.asset_UUID = @asset and l.lc_belmemex_mloc_id = 23 and r.raw_data is not null", "@asset", New Guid(uuid))))
            ' The motor's default bands (Speed, Pole Pass) and the added one are stored with their search ranges and a peak each.
            Dim bands As DataTable = CType(atd.demod.dsBandAlarms, DataSet).Tables("actualTable")
            For Each band As DataRow In bands.Rows
                Dim seq As Integer = CInt(band("Ordering_Seq"))
                Assert.Equal(CStr(band("BandName")), CStr(program.Scalar("select name from spa_alarm_reg where ordering_seq = @seq and rstat_type_code = 1", "@seq", seq)))
                Assert.Equal(CDbl(band("maxFreq")), CDbl(program.Scalar("select max_in_hz_or_ord from spa_alarm_reg where ordering_seq = @seq", "@seq", seq)), 2)
                Assert.Equal(1, CInt(program.Scalar("select count(*) from belmemex_spa_peak where ordering_seq = @seq and rstat_type_code = 1 and peak_freq is not null", "@seq", seq)))
            Next
            Assert.Equal({"Speed", "Pole Pass", "My band"}, bands.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("BandName"))).ToArray)
            For Each form As Form In Application.OpenForms.Cast(Of Form).ToList
                form.Close()
            Next

            ' Reopened from the motor's test history: the saved test selected there, its data viewer's command
            ' (Req\emaxComp.xml's Data row of test type 15) opens it on its spectrum with the load variation and the
            ' operating speed (the nameplate's 1770 rpm) as saved.
            With program.Form.activeSelection.testHistory
                .asset_UUID = uuid
                .asset_org_site = ProgramBehindTheCheck.SiteCode
                .asset_name = "Motor 15"
                .asset_location = "Plant"
                .belmemex_as_type_id = "1"
                .as_type_code = "1"
                .belmemex_as_sect_id = "1"
                .test_type_id = 15
                .gmt_date_time = CStr(atd.com.m_GMTTestDateTime)
            End With
            Dim viewer As String = emax.getMethodName("Data", "15")
            boxes = MessageBoxAnswerer.Run(Sub() emax.methodInterface(viewer, 0), Function(caption, text) DialogResult.OK)
            Assert.Empty(boxes)
            Dim reopened As Form = program.Form.MdiChildren.Concat(Application.OpenForms.Cast(Of Form)).First(Function(f) f.GetType.Name = "FormDemodSpectrum" AndAlso f IsNot spectrum)
            Dim saved As Object = CType(reopened, Object).GetActiveTestData()
            Assert.Equal(CDbl(atd.demod.LoadVar), CDbl(saved.demod.LoadVar), 4)
            Assert.Equal(1770.0, CDbl(saved.demod.NPOperatingSpeed))
            ' Its speed as accepted and saved, the pole pass's (was the speed band's peak, 1763.52).
            Assert.Equal(CSng(atd.demod.Speed).ToString("#.##"), CStr(CType(reopened.Controls.Find("GridCursor", True).Single, Object).ActiveSheet.Cells(6, 1).Text))
            ' The saved speed's status (0, a verified number), which the window's speed cell shows it by.
            Assert.Equal(0, CInt(saved.demod.Speed_lc_status))
            reopened.Close()
            ' The same test from the Analyst GUI's test history (its Data button's request, TestHistoryController): its
            ' simplified spectrum window with the saved load variation, the board's ripple (2/pi %).
            BehindTheCheck.Invoke(program.Form, "StartAnalystGUI")
            Dim analyst_history As New MCEGoldGUI.AssetManager.Simplified.TestHistoryController(program.Form.SimpleContainer, program.Form.SimpleContainer.References)
            Dim data_args As New ZenroLin.TestDataIdentifierArgs With {.Selection = New ZenroLin.SelectionIdentifier(ProgramBehindTheCheck.SiteCode, "1", uuid),
                .SectionType = ZenroLin.BelmemexSectionType.Stator, .TestType = ZenroLin.BelmemexTestTypes.DEMOD, .TechClass = ZenroLin.BelmemexTechClass.EMax,
                .TestDate = Date.Parse(CStr(atd.com.m_GMTTestDateTime).Substring(0, 19), Globalization.CultureInfo.InvariantCulture)}
            Assert.Empty(MessageBoxAnswerer.Run(Sub() analyst_history.RequestToViewTestData(data_args), Function(caption, text) DialogResult.OK,
                Sub(dialog)
                    If dialog.GetType.Name <> "FormDemodAutoSpeedWarning" Then Return
                    ProgramBehindTheCheck.Invoke(dialog, "chkSpeedFromFP_Click", Nothing, EventArgs.Empty)
                    CType(dialog.Controls.Find("cmdAccept", True).Single, Button).PerformClick()
                End Sub))
            Dim simple As Form = Application.OpenForms.Cast(Of Form).Single(Function(f) f.GetType.Name = "DemodSpectrumForm")
            Assert.Equal(".64", CStr(CType(simple.Controls.Find("GridCursor", True).Single, Object).ActiveSheet.Cells(3, 1).Text))

            ' A second test saved a second later; the motor's demodulation history (the waterfall the test history opens
            ' with the dates it selected) lists both, each checked.
            Threading.Thread.Sleep(1000)
            Assert.Empty(MessageBoxAnswerer.Run(Sub() emax.methodInterface(command, New Object), Function(caption, text) DialogResult.OK,
                Sub(dialog)
                    If dialog.GetType.Name <> "FormDemodAutoSpeedWarning" Then Return
                    ProgramBehindTheCheck.Invoke(dialog, "chkSpeedFromFP_Click", Nothing, EventArgs.Empty)
                    CType(dialog.Controls.Find("cmdAccept", True).Single, Button).PerformClick()
                End Sub))
            Dim second As Object = program.Form.MdiChildren.Concat(Application.OpenForms.Cast(Of Form)).First(Function(f) f.GetType.Name = "FormDemodSpectrum" AndAlso f IsNot spectrum AndAlso f IsNot reopened)
            MessageBoxAnswerer.Run(Sub() CType(second.SaveTestDataMenu, ToolStripMenuItem).PerformClick(), Function(caption, text) If(caption = "Compose Message", DialogResult.No, DialogResult.OK))
            Dim args As New WaterfallTests.GraphArguments With {.SelectedDates = New List(Of String) From {CStr(atd.com.m_GMTTestDateTime), CStr(second.GetActiveTestData().com.m_GMTTestDateTime)},
                .AssetOrgSite = ProgramBehindTheCheck.SiteCode, .AssetUUID = uuid, .AssetSectionId = 1, .TestTypeId = 15}
            Assert.Empty(MessageBoxAnswerer.Run(Sub() emax.methodInterface("displaywaterfallgraph", args), Function(caption, text) DialogResult.OK))
            Dim history As Form = program.Form.MdiChildren.Single(Function(f) f.GetType.Name = "DemodWaterfall")
            Dim rows = CType(history.Controls.Find("listChartData", True).Single, ListView).Items.Cast(Of ListViewItem)
            Assert.Equal(2, rows.Count)
            Assert.All(rows, Sub(r) Assert.True(r.Checked))
            history.Close()
            window.Dispose()
        End Using
    End Sub

    ''' <summary>The motor's nameplate: 60 Hz, 1770 rpm, 20 A full load (the board's motor runs at full load: its 1 Hz slip
    ''' gives 1770 rpm).</summary>
    Friend Shared Sub AddNameplate(program As ProgramBehindTheCheck, uuid As String)
        program.AddNameplateValue(uuid, 4, 60)
        program.AddNameplateValue(uuid, 123, 1770)
        program.AddNameplateValue(uuid, 115, 20)
    End Sub
End Class
