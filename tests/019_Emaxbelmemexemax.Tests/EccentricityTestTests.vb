''' <summary>
''' An eccentricity test as the user runs it from the test selection, with the main program behind the licence check
''' (a P-series EMAX) on the SQL Server stand-in and the P-series board's stand-in: component "2"'s set-up panel opened
''' on the asset's eccentricity set-up (testSelection, forminitialize), its Test button's command (the method
''' Req\emaxComp.xml gives the test type, sent to methodInterface), the capture calculated and shown on the start
''' window, then saved from its File menu through the data layer and reopened from the test history.
''' </summary>
Public Class EccentricityTestTests

    <Fact>
    Public Sub EccentricityTest_FromTheTestSelection_IsCalculatedShownSavedAndReopened()
        Using program As New ProgramBehindTheCheck
            Dim uuid = program.NewAsset("Motor 11")
            DemodTestTests.AddNameplate(program, uuid)
            ' Its rotor bars, typed in its Nameplate tab (item 4, kept under type code 34).
            program.AddNameplateValue(uuid, 34, 46)
            ' The asset's eccentricity set-up (test type 11): probe 1, a 60 Hz line, a CT of 1 (set-up items 16, 17).
            program.Exec("insert into ts_probe (UUID, probe_id, asset_org_site, test_type_id, belmemex_as_sect_id, belmemex_tech_class_id, rstat_type_code, asset_UUID) values (newid(), 1, @site, 11, 1, 2, 1, @asset)",
                         "@asset", New Guid(uuid), "@site", ProgramBehindTheCheck.SiteCode)
            For Each item In {({16, 60}), ({17, 1})}
                program.Exec("insert into ts_asset_num_data (UUID, ts_id, asset_UUID, data_value, asset_org_site, rstat_type_code) values (newid(), @ts, @asset, @value, @site, 1)",
                             "@ts", item(0), "@asset", New Guid(uuid), "@value", item(1), "@site", ProgramBehindTheCheck.SiteCode)
            Next
            ' The asset and its eccentricity test picked in the test selection.
            With program.Form.activeSelection
                .asset.asset_UUID = uuid
                .asset.asset_org_site = ProgramBehindTheCheck.SiteCode
                .asset.belmemex_as_type_id = "1"
                .test.belmemex_as_sect_id = "1"
                .test.test_type_id = "11"
                .test.test_name = "Eccentricity"
            End With
            program.Emax.loadConfigEmaxXml()
            Dim command As String = program.Emax.getMethodName("Test", "11")

            Dim boxes = MessageBoxAnswerer.Run(Sub()
                                                   Dim panel As Object = program.Emax.testSelection()
                                                   Dim host As New Form
                                                   host.Controls.Add(panel.PanelMain)
                                                   panel.forminitialize(program.Form, program.Pdl.getTestSetupDatasetByAsset(ProgramBehindTheCheck.SiteCode, uuid))
                                                   program.Emax.methodInterface(command, New Object)
                                               End Sub, Function(caption, text) DialogResult.OK)
            Assert.Empty(boxes)

            ' Shown on its spectrum, calculated from the board's motor: 20 A on each phase, balanced, at 60 Hz.
            Dim spectrum As Object = program.Form.MdiChildren.Single(Function(f) f.GetType.Name = "FormEccenSpectrum")
            Dim atd As Object = spectrum.ActiveTestData
            Assert.Equal(1, CInt(atd.eccen.ProbeSetting))
            Assert.InRange(CSng(atd.eccen.CurrentTotRMSImbal), 0.0, 0.1)
            Assert.Equal(60.0, CDbl(atd.eccen.MaxAmpFreq1), 1)
            ' Its test-data grid shows each phase's RMS current (rows 2 to 4).
            Dim grid As Object = CType(spectrum, Form).Controls.Find("gridTestData", True).Single
            For row = 2 To 4
                Assert.InRange(Double.Parse(CStr(grid.ActiveSheet.Cells(row, 1).Text), Globalization.CultureInfo.InvariantCulture), 19.9, 20.1)
            Next
            ' Its speed, estimated from the nameplate (1770 rpm at full load), shown as a number.
            Assert.Equal("1769.97", CStr(grid.ActiveSheet.Cells(10, 1).Text))
            ' Its eccentricity frequency, the bars times the shaft's turns a second (was 0: 'The number of rotor bars is unknown').
            Assert.Equal("1356.97", CStr(grid.ActiveSheet.Cells(11, 1).Text))
            ' A click on the chart (the window's own MouseDown handler) puts the cursor on the spectrum's line under the point
            ' clicked, a third of the way along the axis shown, halfway up; the cursor column of the spectrum grid shows its frequency.
            Dim chart As Object = CType(spectrum, Form).Controls.Find("chart", True).Single
            Dim group As Object = chart.ChartGroups(CInt(atd.eccen.Spec.chGroup_Prm))
            Dim clicked As Double = (2 * CDbl(chart.ChartArea.AxisX.Min) + CDbl(chart.ChartArea.AxisX.Max)) / 3
            Dim px, py As Integer
            group.DataCoordToCoord(clicked, (CDbl(group.ChartData.MinY) + CDbl(group.ChartData.MaxY)) / 2, px, py)
            ProgramBehindTheCheck.Invoke(chart, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, px, py, 0))
            Dim cursor As Double = CDbl(ProgramBehindTheCheck.Member(spectrum, "cLineChart_VLine").X(0))
            Dim shown As Double = CDbl(chart.ChartArea.AxisX.Max) - CDbl(chart.ChartArea.AxisX.Min)
            Assert.InRange(cursor, clicked - shown / 200, clicked + shown / 200)
            Assert.Equal(Format(cursor, "#.000"), CStr(CType(CType(spectrum, Form).Controls.Find("gridSpectrum", True).Single, Object).ActiveSheet.Cells(1, 2).Text))

            ' Saved from the window's File menu: the test event, its results and the three current channels.
            ' The program confirms the save and offers a message about the test (declined).
            boxes = MessageBoxAnswerer.Run(Sub() CType(spectrum.SaveTestDataMenu, ToolStripMenuItem).PerformClick(),
                                           Function(caption, text) If(caption = "Compose Message", DialogResult.No, DialogResult.OK))
            Assert.Equal({"Data Saved", "Compose Message"}, boxes.Select(Function(b) b.Split("|"c)(0)).ToArray)
            Assert.Equal("11", CStr(program.Scalar("select test_type_id from belmemex_test_event")))
            Assert.Equal(3, CInt(program.Scalar("select count(*) from belmemex_sp_raw_data")))
            Dim rms1 = program.Scalar("select n.data_value from mevent_num_data n inner join meas_location l on n.meas_loc_UUID = l.UUID where l.lc_belmemex_mloc_id = 57")
            Assert.InRange(CDbl(rms1), 19.9, 20.1)
            For Each form In program.Form.MdiChildren
                form.Close()
            Next

            ' Reopened from the asset's test history: the saved test selected there, its data viewer's command
            ' (Req\emaxComp.xml's Data row of test type 11) opens it on its spectrum with the values saved.
            With program.Form.activeSelection.testHistory
                .asset_UUID = uuid
                .asset_org_site = ProgramBehindTheCheck.SiteCode
                .asset_name = "Motor 11"
                .asset_location = "Plant"
                .belmemex_as_type_id = "1"
                .belmemex_as_sect_id = "1"
                .test_type_id = 11
                .gmt_date_time = CStr(atd.com.m_GMTTestDateTime)
            End With
            Dim viewer As String = program.Emax.getMethodName("Data", "11")
            boxes = MessageBoxAnswerer.Run(Sub() program.Emax.methodInterface(viewer, 0), Function(caption, text) DialogResult.OK)
            Assert.Empty(boxes)
            Dim reopened As Object = program.Form.MdiChildren.Single(Function(f) f.GetType.Name = "FormEccenSpectrum")
            Assert.NotSame(spectrum, reopened)
            Assert.Equal(CDbl(atd.eccen.CurrentTotRMSImbal), CDbl(reopened.ActiveTestData.eccen.CurrentTotRMSImbal), 3)
            Dim reopened_grid As Object = CType(reopened, Form).Controls.Find("gridTestData", True).Single
            For Each row In {2, 3, 4, 10}
                Assert.Equal(CStr(grid.ActiveSheet.Cells(row, 1).Text), CStr(reopened_grid.ActiveSheet.Cells(row, 1).Text))
            Next

            ' Options, Correct Displayed Data: the CT made 2, OK (not saved yet when the dialog asks): the window shows 40 A a
            ' phase; File, Save Changed Data stores it. The signed-in agent's group allows starting tests (the dialog's OK asks).
            Dim groups As New DataTable
            groups.Columns.Add("rights")
            groups.Rows.Add("<NewDataSet><user_right_def><right_id>" & CInt(Global.belmemex.util.agentRightsEnum.rightsteststarting) & "</right_id><isAllowed>1</isAllowed></user_right_def></NewDataSet>")
            ProgramBehindTheCheck.SetField(program.Form.activeSelection.agentrights, "_groups", groups)
            Dim options = CType(CType(reopened, Form).Controls.OfType(Of MenuStrip).First.Items.Cast(Of ToolStripItem).First(Function(i) i.Text = "Options"), ToolStripMenuItem)
            boxes = MessageBoxAnswerer.Run(Sub() options.DropDownItems.Cast(Of ToolStripItem).First(Function(i) i.Text = "Correct Displayed Data").PerformClick(),
                Function(caption, text) DialogResult.No,
                Sub(dialog)
                    If dialog.GetType.Name <> "FormCorrectionsDialog" Then Return
                    dialog.Controls.Find("txtCurrentTransformerScale", True).Single.Text = "2"
                    CType(dialog.Controls.Find("cmdOK", True).Single, Button).PerformClick()
                End Sub)
            Assert.Equal({"Data Changed|Do you want to save the changes?"}, boxes)
            For row = 2 To 4
                Assert.InRange(Double.Parse(CStr(reopened_grid.ActiveSheet.Cells(row, 1).Text), Globalization.CultureInfo.InvariantCulture), 39.8, 40.2)
            Next
            boxes = MessageBoxAnswerer.Run(Sub() CType(reopened.SaveChangedDataMenu, ToolStripMenuItem).PerformClick(), Function(caption, text) DialogResult.OK)
            Assert.Equal({"Data Saved|Save Complete!"}, boxes)
            Assert.InRange(CDbl(program.Scalar("select n.data_value from mevent_num_data n inner join meas_location l on n.meas_loc_UUID = l.UUID where l.lc_belmemex_mloc_id = 57")), 39.8, 40.2)
            ' Saved, nothing is left to save: the menu item is off.
            Assert.False(CType(reopened.SaveChangedDataMenu, ToolStripMenuItem).Enabled)
            CType(reopened, Form).Close()
        End Using
    End Sub
End Class
