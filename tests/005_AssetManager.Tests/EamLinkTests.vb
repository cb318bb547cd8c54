''' <summary>A PdMAEYE (EAM) linked to a folder in the folder window, its channel test set-up stored through the data layer.</summary>
Public Class EamLinkTests

    ''' <summary>
    ''' A folder of a site with a controller (EAC) and a free single-mode EAM is edited: the user ticks "Link Segment to PdMAEYE", picks the
    ''' asset type, the EAM and its assignment and presses OK. The channel of the asset type (the template's rows: the global test set-up
    ''' items, the test locations) is stored on the folder, the EAM's link with it.
    ''' </summary>
    <Fact>
    Public Sub LinkingAnEamToAFolder_StoresItsChannelWithTheTestSetup()
        Using program As New ProgramBehindTheCheck()
            Dim folder = program.NewFolder("Pump line")
            program.Exec("update segment set sg_db_site = '0000000000000000' where segment_UUID = @uuid", "@uuid", folder)
            Dim eac_uuid = Guid.NewGuid.ToString.ToUpper
            Dim eam_uuid = Guid.NewGuid.ToString.ToUpper
            program.Exec("insert into eac (UUID, user_tag_ident, user_serial) values (@uuid, 'Pump house EAC', 'EAC-7')", "@uuid", eac_uuid)
            program.Exec("insert into eac_on_site (eac_UUID, site_code) values (@uuid, @site)", "@uuid", eac_uuid, "@site", ProgramBehindTheCheck.SiteCode)
            program.Exec("insert into eam (UUID, user_tag_ident, serial, multi_mode, user_serial, conn_info, rstat_type_code, eam_status) values (@uuid, 'Pump EAM', 'EM-1001', '1', 'P-01', '127.0.0.1', 1, 0)", "@uuid", eam_uuid)
            program.Exec("insert into eam_on_eac (eam_UUID, eac_uuid, rstat_type_code) values (@eam, @eac, 1)", "@eam", eam_uuid, "@eac", eac_uuid)
            ' The induction motor's channel set-up is the schema's: its SCM slot default, single-mode mapping and global channel
            ' test set-up items 1 and 2.
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.SelectFolder(folder)
                    program.AssetManager.methodInterface("editSegment")
                    Dim window = ProgramBehindTheCheck.OpenForm("FormEditSegment")
                    Dim controls = AllControls(window)
                    controls.OfType(Of CheckBox).Single(Function(c) c.Text = "Link Segment to PdMAEYE").Checked = True
                    CType(controls.Single(Function(c) c.Name = "assetTypeCB"), ComboBox).SelectedIndex = 0
                    CType(controls.Single(Function(c) c.Name = "eamCB"), ComboBox).SelectedIndex = 0
                    Assert.Equal("1", CType(controls.Single(Function(c) c.Name = "eamAssetAssignmentCB"), ComboBox).SelectedItem.ToString)
                    ProgramBehindTheCheck.Click(window, "btnOk")
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.Equal({"Edit Segment|Segment Information has been Updated"}, shown)
            Assert.Equal(1, CInt(program.Scalar("select count(*) from eam_on_segment where segment_UUID = @segment and eam_uuid = @eam", "@segment", folder, "@eam", eam_uuid)))
            Dim channel = program.Scalar("select channel_UUID from channel_on_segment where segment_UUID = @segment and asset_assignment = '1'", "@segment", folder).ToString
            Assert.Equal(1, CInt(program.Scalar("select count(*) from channel where UUID = @uuid and belmemex_as_type_id = 1 and multi_mode = '1'", "@uuid", channel)))
            Assert.Equal("1,2", program.Scalar("select group_concat(channel_ts_id) from (select channel_ts_id from ts_channel_num_data where channel_UUID = @uuid order by channel_ts_id)", "@uuid", channel).ToString)
            Assert.Equal(2, CInt(program.Scalar("select count(*) from ts_channel_test_location where channel_UUID = @uuid", "@uuid", channel)))
        End Using
    End Sub

    Private Shared Function AllControls(parent As Control) As List(Of Control)
        Dim found As New List(Of Control)
        For Each c As Control In parent.Controls
            found.Add(c)
            found.AddRange(AllControls(c))
        Next
        Return found
    End Function

End Class
