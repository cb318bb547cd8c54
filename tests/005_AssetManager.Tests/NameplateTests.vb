Imports belmemex.util

''' <summary>An asset's nameplate opened from the site navigator's asset list, edited and saved through the data layer.</summary>
Public Class NameplateTests

    <Fact>
    Public Sub EditAsset_FromTheAssetListsMenu_ChangedSerialNumberAndNameplateValues_AreSavedToTheAsset()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(agentRightsEnum.procstruct_layout, agentRightsEnum.asset_maint, agentRightsEnum.CanSave)
            Dim folder = program.NewFolder("Line 2")
            Dim asset_uuid = program.NewAsset("Fan 4", folder)
            program.Exec("update asset set serial_number = 'SN-100' where UUID = @uuid", "@uuid", asset_uuid)
            ' The induction motor's required horsepower, as the add window saves it.
            program.Exec("update asset_num_data set data_value = 40 where asset_UUID = @uuid", "@uuid", asset_uuid)
            Dim shown_value As String = Nothing
            Dim tabs_fill As Boolean
            Dim listed As Boolean
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim navigator = program.OpenNavigatorAtSite()
                    ProgramBehindTheCheck.ClickFolder(navigator, "Line 2")
                    ProgramBehindTheCheck.AssetMenu(navigator, "Fan 4", "Edit Asset")
                    Dim nameplate = ProgramBehindTheCheck.OpenForm("FormNamePlateChild")
                    Dim box = ProgramBehindTheCheck.FieldBox(nameplate, "serial_number")
                    shown_value = box.Text
                    ' The nameplate's tabs fill the window's middle panel (a tab control left at its 200 x 100 cut the fields off).
                    tabs_fill = CType(ProgramBehindTheCheck.Member(nameplate, "_tabControl"), Control).Bounds = CType(ProgramBehindTheCheck.Member(nameplate, "PanelMiddle"), Panel).ClientRectangle
                    ProgramBehindTheCheck.TypeInto(box, "SN-200")
                    ' The motor's rotor bars and efficiency, by their type codes (Enter, then leaving the box).
                    ProgramBehindTheCheck.TypeInto(nameplate.Controls.Find("34", True).OfType(Of TextBox)().Single(), "28")
                    ProgramBehindTheCheck.TypeInto(nameplate.Controls.Find("118", True).OfType(Of TextBox)().Single(), "0.93")
                    ProgramBehindTheCheck.TypeInto(ProgramBehindTheCheck.FieldBox(nameplate, "user_tag_ident"), "Fan 5")
                    ProgramBehindTheCheck.Click(nameplate, "buttonOk")
                    Dim sheet = ProgramBehindTheCheck.Member(navigator, "fpsSegmentsAndAssets").ActiveSheet
                    listed = Enumerable.Range(0, sheet.RowCount * sheet.ColumnCount).Any(Function(i) sheet.Cells(i \ sheet.ColumnCount, i Mod sheet.ColumnCount).Text = "Fan 5")
                End Sub, Function(caption, text) DialogResult.No)

            ' No error box: only OK's question after a changed nameplate value, answered No.
            Assert.Equal("Change Warning Settings", shown.Single().Split("|"c)(0))
            Assert.Equal("SN-100", shown_value)
            Assert.True(tabs_fill)
            ' The renamed asset shows its new name in the list.
            Assert.True(listed)
            Assert.Equal("SN-200", program.Scalar("select serial_number from asset where UUID = @uuid", "@uuid", asset_uuid))
            Assert.Equal(28.0, CDbl(program.Scalar("select data_value from asset_num_data where asset_UUID = @uuid and an_type_code = 34", "@uuid", asset_uuid)))
            Assert.Equal(0.93, CDbl(program.Scalar("select data_value from asset_num_data where asset_UUID = @uuid and an_type_code = 118", "@uuid", asset_uuid)))
        End Using
    End Sub

    ''' <summary>
    ''' OK after a changed nameplate value, "Change Warning Settings?" answered Yes: the asset's warning settings window opens
    ''' with its limits listed, and a limit changed there is saved.
    ''' </summary>
    <Fact>
    Public Sub EditAsset_ChangedNameplateValue_YesToChangeWarningSettings_OpensTheAssetsLimits_AndSavesAChangedOne()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(agentRightsEnum.procstruct_layout, agentRightsEnum.asset_maint, agentRightsEnum.CanSave, agentRightsEnum.cLO)
            Dim folder = program.NewFolder("Line 3")
            Dim asset_uuid = program.NewAsset("Fan 6", folder)
            ' Its required horsepower, as the add window saves it.
            program.Exec("update asset_num_data set data_value = 40 where asset_UUID = @uuid", "@uuid", asset_uuid)
            WarningSettingsTests.GiveOwnLimits(program, asset_uuid)
            Dim points As String() = Nothing
            Dim shown_alarm As String = Nothing
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim navigator = program.OpenNavigatorAtSite()
                    ProgramBehindTheCheck.ClickFolder(navigator, "Line 3")
                    ProgramBehindTheCheck.AssetMenu(navigator, "Fan 6", "Edit Asset")
                    Dim nameplate = ProgramBehindTheCheck.OpenForm("FormNamePlateChild")
                    ' The rotor bars typed, then OK clicked (the box is left).
                    Dim rotor_bars = nameplate.Controls.Find("34", True).OfType(Of TextBox)().Single()
                    rotor_bars.Text = "28"
                    ProgramBehindTheCheck.RaiseOn(rotor_bars, "OnLostFocus", EventArgs.Empty)
                    ProgramBehindTheCheck.Click(nameplate, "buttonOk")
                    Dim window = ProgramBehindTheCheck.OpenForm("FormAssetAA")
                    points = ProgramBehindTheCheck.AllListViews(window).SelectMany(Function(l) l.Items.Cast(Of ListViewItem)()).Select(Function(i) i.Text).ToArray()
                    ProgramBehindTheCheck.ShowTabOfPoint(window, "VoltLtLFundRMSImbal_13")
                    Dim alarm = CType(ProgramBehindTheCheck.Member(window, "TextBoxAlarmAbove5"), TextBox)
                    shown_alarm = alarm.Text
                    ProgramBehindTheCheck.TypeInto(alarm, "4")
                    ProgramBehindTheCheck.Click(window, "ButtonOK")
                End Sub, Function(caption, text) If(caption = "Change Warning Settings", DialogResult.Yes, DialogResult.OK))

            Assert.Equal({"Change Warning Settings", "Alert Alarm|Alert Alarm Settings have been Updated"}, shown.Select(Function(s, i) If(i = 0, s.Split("|"c)(0), s)))
            Assert.Contains("VoltLtLFundRMSImbal_13", points)
            Assert.Equal("3", shown_alarm)
            Assert.Equal(28.0, CDbl(program.Scalar("select data_value from asset_num_data where asset_UUID = @uuid and an_type_code = 34", "@uuid", asset_uuid)))
            Dim saved As New DataSet
            saved.ReadXml(New MemoryStream(CType(program.Scalar("select data_value from aa_asset where asset_UUID = @uuid", "@uuid", Guid.Parse(asset_uuid)), Byte())))
            Assert.Equal("4", saved.Tables(0).Select("belmemex_mloc_id = '82' and calc_type_id = '5'").Single()("value"))
        End Using
    End Sub

End Class
