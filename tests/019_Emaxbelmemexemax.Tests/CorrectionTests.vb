Imports System.Reflection

''' <summary>
''' A saved power test corrected in its result window, with the main program behind the licence check on the SQL Server
''' stand-in: opened from the history (waterfall) view's "Open Test Data", corrected through Options, Correct Displayed
''' Data (FormCorrectionsDialog), recalculated and redrawn, and stored through File, Save Changed Data (the data layer's postTestChanges),
''' its swapped channels with it (the test's raw data re-saved).
''' </summary>
Public Class CorrectionTests

    <Fact>
    Public Sub SavedPowerTest_WithACorrectedPTRatioAndSwappedCurrents_IsRecalculatedAndStored()
        Using program As New ProgramBehindTheCheck
            Dim uuid = program.NewAsset("Motor 3")
            With program.Form.activeSelection
                .asset.asset_UUID = uuid
                .asset.asset_org_site = ProgramBehindTheCheck.SiteCode
                .asset.name = "Motor 3"
            End With
            ' The asset's power-test set-up (test type 13, items 9 to 15: 60 Hz, CT and PT of 1, phase to ground,
            ' clockwise, the first angle, no missing current), which the corrections dialog offers.
            For Each item In {({9, 60}), ({10, 1}), ({11, 1}), ({12, 0}), ({13, 0}), ({14, 0}), ({15, 0})}
                program.Exec("insert into ts_asset_num_data (UUID, ts_id, asset_UUID, data_value, asset_org_site, rstat_type_code) values (newid(), @ts, @asset, @value, @site, 1)",
                             "@ts", item(0), "@asset", New Guid(uuid), "@value", item(1), "@site", ProgramBehindTheCheck.SiteCode)
            Next
            ' The signed-in agent's group allows starting tests (the right the dialog's OK asks for), as the login loads it.
            Dim groups As New DataTable
            groups.Columns.Add("rights")
            groups.Rows.Add("<NewDataSet><user_right_def><right_id>" & CInt(Global.belmemex.util.agentRightsEnum.rightsteststarting) & "</right_id><isAllowed>1</isAllowed></user_right_def></NewDataSet>")
            ProgramBehindTheCheck.SetField(program.Form.activeSelection.agentrights, "_groups", groups)
            Dim refs As Object = ProgramComponents.LibraryType("belmemex.util", "ReferenceObjects").GetMethod("CreateReferenceObject").Invoke(Nothing, {program.Form})
            ' 120 V and 10 A a phase, saved.
            WaterfallTests.SavePowerTest(program, refs, uuid, "2026-12-14 20:00:00")
            Assert.Equal(120.0, LineToNeutralVolts(program), 1)
            Dim savedI1 = RawChannel(program, 23), savedI2 = RawChannel(program, 127)
            Assert.NotEqual(savedI1, savedI2)

            ' The history of the asset's power tests, and its "Open Test Data" on the test.
            With program.Form.activeSelection.testHistory
                .asset_UUID = uuid
                .asset_org_site = ProgramBehindTheCheck.SiteCode
                .asset_name = "Motor 3"
                .asset_location = "Plant"
                .belmemex_as_sect_id = "1"
                .test_type_id = 13
                .belmemex_as_type_id = "1" ' a motor (the power results of an asset of no type stop before they are stored)
            End With
            Dim args As New WaterfallTests.GraphArguments With {.SelectedDates = New List(Of String) From {"2026-12-14 20:00:00"},
                .AssetOrgSite = ProgramBehindTheCheck.SiteCode, .AssetUUID = uuid, .AssetSectionId = 1, .TestTypeId = 13}
            Assert.Empty(MessageBoxAnswerer.Run(Sub() program.Emax.methodInterface("displaywaterfallgraph", args), Function(caption, text) DialogResult.OK))
            Dim waterfall As Form = program.Form.MdiChildren.Single(Function(f) f.GetType.Name = "PowerFFTWaterfall")
            Dim list = CType(waterfall.Controls.Find("listChartData", True).Single, ListView)
            ' The row right-clicked (the list's window made, as on the screen).
            Dim handle = list.Handle
            list.Items(0).Selected = True
            Dim atd As Object = list.Items(0).Tag.ATD
            Assert.Empty(MessageBoxAnswerer.Run(Sub() ProgramBehindTheCheck.Invoke(waterfall, "OpenTestDataToolStripMenuItem_Click", Nothing, EventArgs.Empty), Function(caption, text) DialogResult.OK))
            Dim window As Form = program.Form.MdiChildren.Concat(Application.OpenForms.Cast(Of Form)).First(Function(f) f.GetType.Name = "FormPowerFFT")

            ' Its Power FFT: phase 1's power (V1 x I1) has its line at twice the line frequency, 120 V x 10 A = 1.2 kW.
            Assert.Equal(1.2, PowerFftAt120Hz(window, atd), 2)

            ' Options, Correct Displayed Data: the PT ratio made 2, the currents I1 and I2 swapped, OK (and not saved yet when the dialog asks on closing).
            Dim boxes = MessageBoxAnswerer.Run(Sub() MenuItem(window, "Options", "Correct Displayed Data").PerformClick(), Function(caption, text) DialogResult.No,
                Sub(dialog)
                    If dialog.GetType.Name <> "FormCorrectionsDialog" Then Return
                    dialog.Controls.Find("txtPotentialTransformerScale", True).Single.Text = "2"
                    Dim swap = CType(dialog.Controls.Find("cboSwapSignal", True).Single, ComboBox)
                    swap.SelectedIndex = swap.Items.IndexOf("I1 and I2")
                    CType(dialog.Controls.Find("cmdOK", True).Single, Button).PerformClick()
                End Sub)
            ' Asked on the dialog's closing whether to save the changes (answered No), and nothing else.
            Assert.Equal({"Data Changed|Do you want to save the changes?"}, boxes)
            ' The corrected PT ratio, and the results recalculated with it: 240 V line to neutral.
            Assert.Equal(2.0F, CSng(atd.power.PotentialTransformer))
            Assert.Equal(240.0, CDbl(atd.com.vType.VoltLtLFundRMS1_0) / Math.Sqrt(3), 1)
            Assert.False(CBool(atd.com.m_IsChangeSaved))
            ' The window redrawn with them: V1 (240 V) x I2 (swapped in), 2.4 kW.
            Assert.Equal(2.4, PowerFftAt120Hz(window, atd), 2)

            ' File, Save Changed Data: the corrected results stored (240 V line to neutral), the corrected PT ratio with the
            ' test's own values (location 97), the test's header (belmemex_test_event) stamped with the time of the change, and
            ' its raw data with the two current channels swapped.
            Dim started = DateTime.UtcNow.AddSeconds(-1)
            boxes = MessageBoxAnswerer.Run(Sub() MenuItem(window, "File", "Save Changed Data").PerformClick(), Function(caption, text) DialogResult.OK)
            Assert.Equal({"Data Saved|Save Complete!"}, boxes)
            Assert.Equal(240.0, LineToNeutralVolts(program), 1)
            Assert.Equal(2.0, CDbl(program.Scalar("select data_value from belmemex_test_event_num_data where belmemex_mloc_id = 97")))
            Dim headerUpdated = program.Scalar("select gmt_last_updated from belmemex_test_event where asset_UUID = @asset", "@asset", New Guid(uuid))
            Assert.InRange(CDate(headerUpdated), started, DateTime.UtcNow.AddSeconds(1))
            Assert.Equal(savedI2, RawChannel(program, 23))
            Assert.Equal(savedI1, RawChannel(program, 127))
            window.Close()
            waterfall.Close()
        End Using
    End Sub

    ''' <summary>The Power FFT window's phase 1 line at 120 Hz (its chart's X in hertz), in kW.</summary>
    Private Shared Function PowerFftAt120Hz(window As Form, atd As Object) As Double
        Dim series As Object = CType(window.Controls.Find("chart", True).First, Object).ChartGroups(CInt(atd.power.Pw_FFT.chGroup_Prm)).ChartData.SeriesList(0)
        Dim x = CType(series.X, IEnumerable).Cast(Of Object).Select(Function(v) CDbl(v)).ToList
        Return CDbl(CType(series.Y, IEnumerable).Cast(Of Object).ElementAt(x.FindIndex(Function(f) Math.Abs(f - 120) < 0.01)))
    End Function

    Private Shared Function LineToNeutralVolts(program As ProgramBehindTheCheck) As Double
        Return CDbl(program.Scalar("select n.data_value from mevent_num_data n inner join meas_location l on n.meas_loc_UUID = l.UUID where l.lc_belmemex_mloc_id = 79"))
    End Function

    ''' <summary>The stored samples of the test's raw channel on the given measurement location (23 I1, 127 I2).</summary>
    Private Shared Function RawChannel(program As ProgramBehindTheCheck, mloc_id As Integer) As Single()
        Dim bytes = CType(program.Scalar("select r.raw_data from belmemex_sp_raw_data r inner join meas_location l on r.meas_loc_UUID = l.UUID where l.lc_belmemex_mloc_id = @mloc", "@mloc", mloc_id), Byte())
        Dim samples(bytes.Length \ 4 - 1) As Single
        Buffer.BlockCopy(bytes, 0, samples, 0, bytes.Length)
        Return samples
    End Function

    Private Shared Function MenuItem(window As Form, menu As String, item As String) As ToolStripItem
        Dim bar = window.Controls.OfType(Of MenuStrip).First(Function(m) m.Items.Cast(Of ToolStripItem).Any(Function(i) i.Text.Replace("&", "") = menu))
        Dim top = CType(bar.Items.Cast(Of ToolStripItem).First(Function(i) i.Text.Replace("&", "") = menu), ToolStripMenuItem)
        Return top.DropDownItems.Cast(Of ToolStripItem).First(Function(i) i.Text = item)
    End Function
End Class
