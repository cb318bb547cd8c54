Imports System.Reflection

''' <summary>
''' An asset's EMAX test set-up edited on component "2"'s set-up panel and saved through the data layer, with the main
''' program behind the licence check on the SQL Server stand-in: the panel is opened as the main program's test selection
''' opens it (testSelection, PanelMain, forminitialize with the asset's set-up from getTestSetupDatasetByAsset), saved as
''' its Save does (editAssetTestSetupDataset of the set-up the panel edited) and read back on the next opening.
''' </summary>
Public Class TestSetupTests

    <Fact>
    Public Sub AutoTestSetup_ChangedOnThePanel_IsSavedAndShownOnTheNextOpening()
        Using program As New ProgramBehindTheCheck
            Dim uuid = program.NewAsset("Motor 7")
            ' The asset's EMAX auto-test set-up (test type 16): probe 1, a 60 Hz line, CT and PT of 1, phase to ground,
            ' clockwise, 120 degrees, no missing current (set-up items 2 to 8).
            program.Exec("insert into ts_probe (UUID, probe_id, asset_org_site, test_type_id, belmemex_as_sect_id, belmemex_tech_class_id, rstat_type_code, asset_UUID) values (newid(), 1, @site, 16, 1, 2, 1, @asset)",
                         "@asset", New Guid(uuid), "@site", ProgramBehindTheCheck.SiteCode)
            For Each item In {({2, 60}), ({3, 1}), ({4, 1}), ({5, 0}), ({6, 0}), ({7, 0}), ({8, 0})}
                program.Exec("insert into ts_asset_num_data (UUID, ts_id, asset_UUID, data_value, asset_org_site, rstat_type_code) values (newid(), @ts, @asset, @value, @site, 1)",
                             "@ts", item(0), "@asset", New Guid(uuid), "@value", item(1), "@site", ProgramBehindTheCheck.SiteCode)
            Next
            With program.Form.activeSelection
                .asset.asset_UUID = uuid
                .asset.asset_org_site = ProgramBehindTheCheck.SiteCode
                .asset.belmemex_as_type_id = "1"
                .test.belmemex_as_sect_id = "1"
                .test.test_type_id = "16"
            End With

            ' Opened, the CT ratio typed in (the field keeps it when left) and saved.
            Dim setup As DataSet = Nothing
            Dim panel As Object = Nothing
            Dim boxes = MessageBoxAnswerer.Run(Sub() panel = OpenSetupPanel(program, setup), Function(caption, text) DialogResult.OK)
            Assert.Empty(boxes)
            Dim ct As TextBox = CurrentTransformerBox(panel)
            Assert.Equal("1", ct.Text)
            ct.Text = "50"
            GetType(Control).GetMethod("OnLostFocus", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(ct, {EventArgs.Empty})
            program.Pdl.editAssetTestSetupDataset(setup, program.Form.activeSelection.site.site_code)
            Assert.Equal(50.0, CDbl(program.Scalar("select data_value from ts_asset_num_data where ts_id = 3 and asset_UUID = @asset", "@asset", New Guid(uuid))))

            ' The next opening reads the saved set-up: the CT ratio is 50, the PT ratio as it was.
            Dim reopened = OpenSetupPanel(program, Nothing)
            Assert.Equal("50", CurrentTransformerBox(reopened).Text)
            Assert.Equal("1", CType(reopened.PanelMain.Controls.Find("txtPotentialTrans", True)(0), TextBox).Text)
            ' The auto test's first start screen, from the program's form definitions (Req\FormControlDef.xml).
            Assert.Equal("Phasor", CType(reopened.PanelMain.Controls.Find("cboAuto_0", True)(0), ComboBox).SelectedItem.Text)
        End Using
    End Sub

    ''' <summary>The panel's probe cleared: the test selection's Test (IsTestValid) asks for a probe and runs nothing.</summary>
    <Fact>
    Public Sub ProbeCleared_TheTestAsksForAProbe()
        Using program As New ProgramBehindTheCheck
            PowerRetestTests.NewPowerTestAsset(program, "Motor 8", 2)
            program.Form.activeSelection.test.test_type_id = "16"
            Dim panel As Object = Nothing
            Assert.Empty(MessageBoxAnswerer.Run(Sub() panel = OpenSetupPanel(program, Nothing), Function(caption, text) DialogResult.OK))
            Dim probe = CType(panel.PanelMain.Controls.Find("cboProbeSetting", True)(0), ComboBox)
            Assert.True(probe.SelectedIndex >= 0)
            Dim valid As Boolean = True
            Dim boxes = MessageBoxAnswerer.Run(Sub()
                                                   probe.SelectedIndex = -1
                                                   valid = panel.IsTestValid()
                                               End Sub, Function(caption, text) DialogResult.OK)
            Assert.Equal({"Missing Input Value|Please select a probe from the list."}, boxes)
            Assert.False(valid)
        End Using
    End Sub

    ''' <summary>The set-up panel as the test selection opens it for the selected asset and test; setup: the set-up it edits.</summary>
    Private Shared Function OpenSetupPanel(program As ProgramBehindTheCheck, ByRef setup As DataSet) As Object
        Dim selection = program.Form.activeSelection
        setup = program.Pdl.getTestSetupDatasetByAsset(selection.asset.asset_org_site, selection.asset.asset_UUID)
        setup.AcceptChanges()
        Dim panel As Object = program.Emax.testSelection()
        Dim host As New Form
        host.Controls.Add(panel.PanelMain)
        panel.forminitialize(program.Form, setup)
        Return panel
    End Function

    Private Shared Function CurrentTransformerBox(panel As Object) As TextBox
        Return CType(panel.PanelMain.Controls.Find("txtCurrentTrans", True)(0), TextBox)
    End Function
End Class
