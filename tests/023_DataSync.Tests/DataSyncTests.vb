''' <summary>
''' Component DataSync as the main program loads it from its registry file, behind the licence check, logged in as a
''' field tester on the network (network and local database on the SQL Server stand-in).
''' </summary>
Public Class DataSyncTests

    <Fact>
    Public Sub TheDataSyncMenuOpensTheDataSyncWindowOverTheLocalDatabase()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(Global.belmemex.util.agentRightsEnum.AgentComponent)
            program.Form.ConstructUIMenus()
            Dim menu = program.Form.Menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "DataSync")
            Dim item = menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "DataSync...")

            program.Form.Show()
            item.PerformClick()
            Application.DoEvents()

            ' The window opens, its local database of the network's version and enterprise: down-sync is offered.
            Dim window = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.GetType().FullName = "DataSync.belmemex.datasync.FrmDataSyncNew")
            Assert.True(window.Visible)
            Assert.True(window.Controls.Find("BtnDownSync", True).Single().Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub RemoveSiteMarksTheSiteDeletedAndTakesItsAccountsOff()
        Using program As New ProgramBehindTheCheck(Global.belmemex.util.AppMode.NetworkDesktop)
            program.Form.ConstructUIMenus()
            Dim menu = program.Form.Menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "DataSync")
            Dim item = menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "Remove Site...")
            ' The site selected in the site navigator.
            program.Form.activeSelection.NodeType = "site"
            program.Form.activeSelection.site.site_code = ProgramBehindTheCheck.SiteCode
            program.Form.activeSelection.site.site_name = "Plant"

            Dim boxes = MessageBoxAnswerer.Run(Sub() item.PerformClick(), Function(caption, text) DialogResult.Yes)

            Assert.Contains(boxes, Function(b) b.StartsWith("Delete Site|You are about to delete Site Plant."))
            Assert.Equal(3L, CLng(program.Scalar(ProgramBehindTheCheck.NetworkDatabase, "select rstat_type_code from site where site_code = @site", "@site", ProgramBehindTheCheck.SiteCode)))
            Assert.Equal(0L, CLng(program.Scalar(ProgramBehindTheCheck.NetworkDatabase, "select count(*) from agent_on_site where site_code = @site", "@site", ProgramBehindTheCheck.SiteCode)))
        End Using
    End Sub

    <Fact>
    Public Sub AnAssetMergedIntoAnotherIsRemovedAndTheOtherKept()
        Using program As New ProgramBehindTheCheck(Global.belmemex.util.AppMode.NetworkDesktop)
            Dim source = program.NewAsset("Pump A")
            Dim target = program.NewAsset("Pump B")
            ' The merge as the asset manager's merge window sends it.
            Dim merge As New DataSet
            Dim table = merge.Tables.Add("Merge")
            For Each column In {"to_asset_org_site", "to_asset_UUID", "to_as_db_id", "to_as_db_site", "to_as_type_code", "to_segment_site", "to_segment_uuid",
                                "from_asset_org_site", "from_asset_UUID", "from_as_db_id", "from_as_db_site", "from_as_type_code"}
                table.Columns.Add(column)
            Next
            table.Rows.Add(ProgramBehindTheCheck.SiteCode, target, 1, "BELMEMEX", 1, ProgramBehindTheCheck.SiteCode, program.VirtualSegment.ToString,
                           ProgramBehindTheCheck.SiteCode, source, 1, "BELMEMEX", 1)

            Dim boxes = MessageBoxAnswerer.Run(Sub() program.Form.getComponentRef("DataSync").methodInterface("pdmasingleassetmerge", merge),
                                               Function(caption, text) DialogResult.Yes)

            Assert.Equal({"Single Asset Merge|Complete."}, boxes)
            Assert.Equal(0L, CLng(program.Scalar(ProgramBehindTheCheck.NetworkDatabase, "select count(*) from asset where UUID = @a", "@a", source)))
            Assert.Equal("Pump B", program.Scalar(ProgramBehindTheCheck.NetworkDatabase, "select user_tag_ident from asset where UUID = @a", "@a", target))
        End Using
    End Sub

    <Fact>
    Public Sub DownSyncOfAPastedAssetCopiesItToTheLocalDatabase()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(Global.belmemex.util.agentRightsEnum.AgentComponent)
            Dim asset = program.NewAsset("Fan 7")
            ' The asset selected in the site navigator.
            program.Form.activeSelection.NodeType = "asset"
            program.Form.activeSelection.setSingleSelectMode()
            With program.Form.activeSelection.asset
                .asset_UUID = asset
                .asset_org_site = ProgramBehindTheCheck.SiteCode
                .name = "Fan 7"
                .as_db_site = "BELMEMEX"
                .as_db_id = "1"
                .as_type_code = "1"
                .asset_segmentsite = ProgramBehindTheCheck.SiteCode
                .asset_segment_uuid = program.VirtualSegment.ToString
                .lc_health_level_id = "5"
            End With
            program.Form.ConstructUIMenus()
            Dim menu = program.Form.Menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "DataSync")
            Dim item = menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "DataSync...")

            Dim sync_record = Path.Combine(ProgramBehindTheCheck.ProgramFolder, "Req", "sync_record.xml")
            Dim shipped_record = File.ReadAllText(sync_record)
            ' The DataSync window: Paste takes the selected asset into the sync list, Down Sync copies it.
            Dim boxes = MessageBoxAnswerer.Run(
                Sub()
                    program.Form.Show()
                    item.PerformClick()
                    Application.DoEvents()
                    Dim window = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.GetType().Name = "FrmDataSyncNew")
                    CType(window.Controls.Find("MSPaste", True).Single(), Button).PerformClick()
                    Try
                        CType(window.Controls.Find("BtnDownSync", True).Single(), Button).PerformClick()
                    Finally
                        window.Close()
                        ' The sync's record of the last down-sync, as shipped (no sync yet).
                        File.WriteAllText(sync_record, shipped_record)
                    End Try
                End Sub,
                Function(caption, text) DialogResult.OK)

            Assert.Equal({"Sync Complete|DataSync complete."}, boxes)
            Assert.Equal("Fan 7", program.Scalar(ProgramBehindTheCheck.LocalDatabase, "select user_tag_ident from asset where UUID = @a", "@a", asset))
        End Using
    End Sub

End Class
