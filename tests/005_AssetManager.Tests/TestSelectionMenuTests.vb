Imports belmemex.util

''' <summary>The test selections as the main window's Assets menu and the simplified program open them, on the selected motor, in the login's practice mode.</summary>
Public Class TestSelectionMenuTests

    ''' <summary>
    ''' Assets > Test Selection... opens on the motor (the menu hands its items, not a technology), and the window's set-up
    ''' check leaves the stored power set-up as it is: phase to ground (0) and the 120 degree angle (0).
    ''' </summary>
    <Fact>
    Public Sub TestSelection_FromTheAssetsMenu_OpensAndKeepsThePhaseToGroundSetup()
        Using program As New ProgramBehindTheCheck()
            Dim asset_uuid = SelectMotorInPracticeMode(program)
            ' Its power test set-up (test type 13, items 9 to 15): 60 Hz, CT and PT of 1, phase to ground, clockwise, 120 degrees, no missing current.
            For Each item In {({9, 60}), ({10, 1}), ({11, 1}), ({12, 0}), ({13, 0}), ({14, 0}), ({15, 0})}
                program.Exec("insert into ts_asset_num_data (UUID, ts_id, asset_UUID, data_value, asset_org_site, rstat_type_code) values (newid(), @ts, @asset, @value, @site, 1)",
                             "@ts", item(0), "@asset", New Guid(asset_uuid), "@value", item(1), "@site", ProgramBehindTheCheck.SiteCode)
            Next
            Dim opened As Boolean
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.Form.Show()
                    program.Form.ConstructUIMenus()
                    Dim assets_menu = program.Form.Menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "Assets")
                    assets_menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "Test Selection...").PerformClick()
                End Sub, Function(caption, text) DialogResult.OK,
                Sub(window)
                    If window.GetType.Name <> "FormTestSelection" Then Return
                    opened = True
                    window.Close()
                End Sub)

            Assert.Empty(shown)
            Assert.True(opened)
            Assert.Equal({0.0, 0.0}, {12, 14}.Select(Function(ts) CDbl(program.Scalar("select data_value from ts_asset_num_data where asset_UUID = @asset and ts_id = @ts", "@asset", New Guid(asset_uuid), "@ts", ts))))
        End Using
    End Sub

    ''' <summary>The simplified test selection's shop settings: station settings enabled, 1000 V and 25 degrees chosen and saved for the session.</summary>
    <Fact>
    Public Sub ShopSettings_FromTheSimpleTestSelection_KeepTheStationsVoltageAndTemperature()
        Using program As New ProgramBehindTheCheck()
            SelectMotorInPracticeMode(program)
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.Form.Show()
                    program.Form.executeMethod("simpleTestSelection", "AssetManager")
                    ProgramBehindTheCheck.Click(ProgramBehindTheCheck.OpenForm("FormTestSelectionSimple"), "btnShopMeasurements")
                End Sub, Function(caption, text) DialogResult.OK,
                Sub(window)
                    If window.GetType.Name <> "FormShopSettings" Then Return
                    ProgramBehindTheCheck.Click(window, "btnUseStationSettings")
                    CType(ProgramBehindTheCheck.Member(window, "cboxVoltage"), ComboBox).SelectedItem = "1000"
                    CType(ProgramBehindTheCheck.Member(window, "tboxTemperature"), TextBox).Text = "25"
                    ProgramBehindTheCheck.Click(window, "btnSave")
                End Sub)

            Assert.Empty(shown)
            With program.Form.SimplifiedModeData
                Assert.Equal({"True", "1000", "25"}, {CStr(.UseStationSettings), CStr(.StationTesterVoltage), CStr(.StationTesterTemperature)})
            End With
        End Using
    End Sub

    ''' <summary>Station settings enabled with 25 degrees, switched off and on again in the shop settings: the 25 degrees are kept and saved.</summary>
    <Fact>
    Public Sub ShopSettings_SwitchedOffAndOnAgain_KeepTheTemperature()
        Using program As New ProgramBehindTheCheck()
            SelectMotorInPracticeMode(program)
            Dim shown_again As String = Nothing
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.Form.Show()
                    program.Form.executeMethod("simpleTestSelection", "AssetManager")
                    ProgramBehindTheCheck.Click(ProgramBehindTheCheck.OpenForm("FormTestSelectionSimple"), "btnShopMeasurements")
                End Sub, Function(caption, text) DialogResult.OK,
                Sub(window)
                    If window.GetType.Name <> "FormShopSettings" Then Return
                    ProgramBehindTheCheck.Click(window, "btnUseStationSettings")
                    CType(ProgramBehindTheCheck.Member(window, "tboxTemperature"), TextBox).Text = "25"
                    ProgramBehindTheCheck.Click(window, "btnUseStationSettings")
                    ProgramBehindTheCheck.Click(window, "btnUseStationSettings")
                    shown_again = CType(ProgramBehindTheCheck.Member(window, "tboxTemperature"), TextBox).Text
                    ProgramBehindTheCheck.Click(window, "btnSave")
                End Sub)

            Assert.Empty(shown)
            Assert.Equal("25", shown_again)
            With program.Form.SimplifiedModeData
                Assert.Equal({"True", "25"}, {CStr(.UseStationSettings), CStr(.StationTesterTemperature)})
            End With
        End Using
    End Sub

    ''' <summary>A motor in a folder of the site, selected; what the check and the login give: the licence's tables, practice mode, the right to test.</summary>
    Private Function SelectMotorInPracticeMode(program As ProgramBehindTheCheck) As String
        program.Form.activeSelection.AppSecurity = program.Form.Licensing.LicenseDataset
        program.Form.activeSelection.isPractice = 1
        program.GrantRights(CType(1, agentRightsEnum))
        Dim asset_uuid = program.NewAsset("Motor 4", program.NewFolder("Line 2"))
        ZenroLin.Events.AssetSelectionEvents.RaiseAssetSelectedEvent(Me, New ZenroLin.AssetManager.Asset With {
            .AssetOrgSite = ProgramBehindTheCheck.SiteCode, .AssetUUID = asset_uuid})
        Return asset_uuid
    End Function

End Class
