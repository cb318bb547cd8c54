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
            ' No site selected: the notice, and nothing removed.
            Assert.Equal({"Delete Site|Please Select an Active Site"}, MessageBoxAnswerer.Run(Sub() item.PerformClick(), Function(caption, text) DialogResult.OK))
            ' The site selected in the site navigator.
            program.Form.activeSelection.NodeType = "site"
            program.Form.activeSelection.site.site_code = ProgramBehindTheCheck.SiteCode
            program.Form.activeSelection.site.site_name = "Plant"

            Dim boxes = MessageBoxAnswerer.Run(Sub()
                                                   program.Form.Show()
                                                   item.PerformClick()
                                               End Sub, Function(caption, text) DialogResult.Yes)

            Assert.Equal({"Delete Site|You are about to delete Site Plant. THIS WILL DELETE ALL THE DATA TIED TO THAT SITE. Do you wish to continue?"}, boxes)
            Assert.True(program.Form.Enabled, "the main window stayed disabled")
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

            Dim boxes = MessageBoxAnswerer.Run(Sub()
                                                   program.Form.Show()
                                                   program.Form.getComponentRef("DataSync").methodInterface("pdmasingleassetmerge", merge)
                                               End Sub, Function(caption, text) DialogResult.Yes)

            Assert.Equal({"Single Asset Merge|Complete."}, boxes)
            Assert.True(program.Form.Enabled, "the main window stayed disabled")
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

            Dim sync_record = Path.Combine(ProgramBehindTheCheck.ProgramFolder, "..", "DataSync", "Req", "sync_record.xml")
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

    <Fact>
    Public Sub UpSyncOfAnAssetAddedOnTheTesterCopiesItToTheNetwork()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(Global.belmemex.util.agentRightsEnum.AgentComponent)
            ' A down-sync through the DataSync window brings the site, its folder and an asset to the tester.
            Dim fan = program.NewAsset("Fan 7")
            SelectAsset(program, fan, "Fan 7")
            Assert.Equal({"Sync Complete|DataSync complete."}, SyncThroughTheWindow(program, "BtnDownSync", True))

            ' Off the network (the field tester's local mode) the tester adds an asset to the local database: the data
            ' layer marks it pending (lc_IsPending 1).
            Dim local_pdo = ProgramBehindTheCheck.GetField(program.Form, "_localPDO")
            Dim offline = program.Pdl.Clone()
            offline.inititializePDO(Global.belmemex.util.AppMode.FieldTesterLocal, program.Form.Licensing, Nothing, ProgramBehindTheCheck.ProgramFolder, ProgramBehindTheCheck.GetField(local_pdo, "_connectToken"))
            Dim pump = NewAsset(program, offline, "Pump 9")
            Assert.Equal(1L, CLng(program.Scalar(ProgramBehindTheCheck.LocalDatabase, "select lc_IsPending from asset where UUID = @a", "@a", pump)))

            ' Back on the network, the DataSync window lists the local assets; Up Sync copies the new one up.
            Dim boxes = SyncThroughTheWindow(program, "BtnUpLoad", False)

            Assert.Equal({"Sync Complete|DataSync complete."}, boxes)
            Assert.Equal("Pump 9", program.Scalar(ProgramBehindTheCheck.NetworkDatabase, "select user_tag_ident from asset where UUID = @a", "@a", pump))
            Assert.Equal(0L, CLng(program.Scalar(ProgramBehindTheCheck.NetworkDatabase, "select lc_IsPending from asset where UUID = @a", "@a", pump)))
            ' No longer pending on the tester.
            Assert.Equal(0L, CLng(program.Scalar(ProgramBehindTheCheck.LocalDatabase, "select lc_IsPending from asset where UUID = @a", "@a", pump)))
        End Using
    End Sub

    <Fact>
    Public Sub TwoWaySyncBringsTheTestersNewAssetUpAndTheNetworksChangeDown()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(Global.belmemex.util.agentRightsEnum.AgentComponent)
            ' A down-sync through the DataSync window brings the site, its folder and an asset to the tester.
            Dim fan = program.NewAsset("Fan 7")
            SelectAsset(program, fan, "Fan 7")
            Assert.Equal({"Sync Complete|DataSync complete."}, SyncThroughTheWindow(program, "BtnDownSync", True))

            ' Off the network the tester adds an asset (pending); on the network the fan is renamed.
            Dim local_pdo = ProgramBehindTheCheck.GetField(program.Form, "_localPDO")
            Dim offline = program.Pdl.Clone()
            offline.inititializePDO(Global.belmemex.util.AppMode.FieldTesterLocal, program.Form.Licensing, Nothing, ProgramBehindTheCheck.ProgramFolder, ProgramBehindTheCheck.GetField(local_pdo, "_connectToken"))
            Dim pump = NewAsset(program, offline, "Pump 9")
            program.Exec(ProgramBehindTheCheck.NetworkDatabase, "update asset set user_tag_ident = 'Fan 7 north', gmt_last_updated = @now where UUID = @a", "@now", DateTime.UtcNow, "@a", fan)

            ' Back on the network, Two Way from the DataSync window with the fan in the sync list.
            Dim boxes = SyncThroughTheWindow(program, "BtnTwoWay", True)

            Assert.Equal({"Sync Complete|DataSync complete."}, boxes)
            Assert.Equal("Pump 9", program.Scalar(ProgramBehindTheCheck.NetworkDatabase, "select user_tag_ident from asset where UUID = @a", "@a", pump))
            Assert.Equal("Fan 7 north", program.Scalar(ProgramBehindTheCheck.LocalDatabase, "select user_tag_ident from asset where UUID = @a", "@a", fan))
        End Using
    End Sub

    <Fact>
    Public Sub DownSyncOfTwoAssetsOfASiteMakesOneLocalAssetsFolderForBoth()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(Global.belmemex.util.agentRightsEnum.AgentComponent)
            Dim fan = program.NewAsset("Fan 7")
            Dim pump = program.NewAsset("Pump 9")
            ' Both assets pasted into the sync list, one after the other, then Down Sync.
            SelectAsset(program, fan, "Fan 7")
            Assert.Equal({"Sync Complete|DataSync complete."}, SyncThroughTheWindow(program, "BtnDownSync", True, Sub() SelectAsset(program, pump, "Pump 9")))
            Assert.Equal(1L, CLng(program.Scalar(ProgramBehindTheCheck.LocalDatabase, "select count(*) from segment where name = 'Local Assets'")))
            Assert.Equal(2L, CLng(program.Scalar(ProgramBehindTheCheck.LocalDatabase, "select count(*) from asset")))
        End Using
    End Sub

    <Fact>
    Public Sub DownSyncAfterAnAssetTheNetworkLacksStillBringsDownTheNextAsset()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(Global.belmemex.util.agentRightsEnum.AgentComponent)
            Dim fan = program.NewAsset("Fan 7")
            SelectAsset(program, fan, "Fan 7")
            Assert.Equal({"Sync Complete|DataSync complete."}, SyncThroughTheWindow(program, "BtnDownSync", True))

            ' Off the network the tester adds an asset the network lacks; on the network the fan is renamed.
            Dim local_pdo = ProgramBehindTheCheck.GetField(program.Form, "_localPDO")
            Dim offline = program.Pdl.Clone()
            offline.inititializePDO(Global.belmemex.util.AppMode.FieldTesterLocal, program.Form.Licensing, Nothing, ProgramBehindTheCheck.ProgramFolder, ProgramBehindTheCheck.GetField(local_pdo, "_connectToken"))
            NewAsset(program, offline, "Aux 1")
            program.Exec(ProgramBehindTheCheck.NetworkDatabase, "update asset set user_tag_ident = 'Fan 7 north', gmt_last_updated = @now where UUID = @a", "@now", DateTime.UtcNow, "@a", fan)

            ' Down Sync of the window's list of local assets: the new one is skipped, the fan comes down.
            Assert.Equal({"Sync Complete|DataSync complete."}, SyncThroughTheWindow(program, "BtnDownSync", False))
            Assert.Equal("Fan 7 north", program.Scalar(ProgramBehindTheCheck.LocalDatabase, "select user_tag_ident from asset where UUID = @a", "@a", fan))
        End Using
    End Sub

    <Fact>
    Public Sub ADownSyncStartedWhenTheNetworkDatabaseCannotBeReachedEndsWithTheProgramsMessageAndCopiesNothing()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(Global.belmemex.util.agentRightsEnum.AgentComponent)
            Dim fan = program.NewAsset("Fan 7")
            SelectAsset(program, fan, "Fan 7")
            program.Form.ConstructUIMenus()
            Dim menu = program.Form.Menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "DataSync")
            Dim item = menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "DataSync...")
            Dim sync_record = Path.Combine(ProgramBehindTheCheck.ProgramFolder, "..", "DataSync", "Req", "sync_record.xml")
            Dim shipped_record = File.ReadAllText(sync_record)
            Dim record_after As String = Nothing
            ' A port of this machine that nothing listens on: the network database's server gone.
            Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
            listener.Start()
            Dim closed_port = CType(listener.LocalEndpoint, Net.IPEndPoint).Port
            listener.Stop()

            ' The DataSync window opened on the network, the fan pasted into the sync list; then the network is lost
            ' (the data layer's server no longer answers) before Down Sync is clicked.
            Dim boxes = MessageBoxAnswerer.Run(
                Sub()
                    program.Form.Show()
                    item.PerformClick()
                    Application.DoEvents()
                    Dim window = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.GetType().Name = "FrmDataSyncNew")
                    CType(window.Controls.Find("MSPaste", True).Single(), Button).PerformClick()
                    program.Pdl.inititializePDO(Global.belmemex.util.AppMode.FieldTesterNetwork, program.Form.Licensing, Nothing, ProgramBehindTheCheck.ProgramFolder,
                        New Global.belmemex.util.ConnectionToken(Global.belmemex.util.ConnectionToken.connectionType.SQL_Authentication, "sa", SqlServerStandIn.StandInFixture.Password, "127.0.0.1",
                                                                 ProgramBehindTheCheck.NetworkDatabase, False, CStr(closed_port), "", Global.belmemex.util.ConnectionToken.security_mode.None, Nothing, Nothing, 0, 5))
                    Try
                        CType(window.Controls.Find("BtnDownSync", True).Single(), Button).PerformClick()
                    Finally
                        window.Close()
                        record_after = File.ReadAllText(sync_record)
                        File.WriteAllText(sync_record, shipped_record)
                    End Try
                End Sub,
                Function(caption, text) DialogResult.OK)

            ' The sync stops at the first table it cannot read from the network, with the program's error message and
            ' no word of completion; no down-sync is recorded and the local database is as it was.
            Assert.Equal({"Error|An error occurred while DataSyncing!"}, boxes)
            Assert.Equal(shipped_record, record_after)
            Assert.Equal(0L, CLng(program.Scalar(ProgramBehindTheCheck.LocalDatabase, "select count(*) from asset")))
            Assert.Equal(0L, CLng(program.Scalar(ProgramBehindTheCheck.LocalDatabase, "select count(*) from site")))
        End Using
    End Sub

    <Fact>
    Public Sub ClearDBOnAFreshInstallationLeavesAFreshLocalDatabase()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(Global.belmemex.util.agentRightsEnum.AgentComponent)
            program.Exec(ProgramBehindTheCheck.LocalDatabase, "insert into site (site_code, name, user_tag_ident) values (@site, 'Plant', 'Plant')", "@site", ProgramBehindTheCheck.SiteCode)
            ' No local database folder yet under DataSync\db, as installed.
            Dim folder = Path.Combine(ProgramBehindTheCheck.ProgramFolder, "..", "DataSync", "db", "MCEGold_FT")
            Try
                Dim boxes = SyncThroughTheWindow(program, "BtnClearDB", False)

                Assert.Equal({"Clear Local Data|There are no assets on your local database. Do you still want to clear the local database?",
                              "Database Cleared|Local Database has been cleared. Please restart the DataSync."}, boxes)
                Assert.True(File.Exists(Path.Combine(folder, "belmemex_db_ft.mdf")))
                Assert.Equal(0L, CLng(program.Scalar(ProgramBehindTheCheck.LocalDatabase, "select count(*) from site")))
            Finally
                If Directory.Exists(folder) Then Directory.Delete(folder, True)
            End Try
        End Using
    End Sub

    ''' <summary>The asset selected in the site navigator.</summary>
    Private Shared Sub SelectAsset(program As ProgramBehindTheCheck, asset As String, name As String)
        program.Form.activeSelection.NodeType = "asset"
        program.Form.activeSelection.setSingleSelectMode()
        With program.Form.activeSelection.asset
            .asset_UUID = asset
            .asset_org_site = ProgramBehindTheCheck.SiteCode
            .name = name
            .as_db_site = "BELMEMEX"
            .as_db_id = "1"
            .as_type_code = "1"
            .asset_segmentsite = ProgramBehindTheCheck.SiteCode
            .asset_segment_uuid = program.VirtualSegment.ToString
            .lc_health_level_id = "5"
        End With
    End Sub

    ''' <summary>
    ''' Opens the DataSync window from the main program's menu, pastes the selected asset where asked (and, after
    ''' select_next selects another, that one too), clicks the sync button and closes the window, keeping the shipped sync
    ''' record; returns the message boxes shown.
    ''' </summary>
    Private Shared Function SyncThroughTheWindow(program As ProgramBehindTheCheck, button As String, paste As Boolean, Optional select_next As Action = Nothing) As List(Of String)
        If program.Form.Menu Is Nothing OrElse Not program.Form.Menu.MenuItems.Cast(Of MenuItem)().Any(Function(m) m.Text = "DataSync") Then program.Form.ConstructUIMenus()
        Dim menu = program.Form.Menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "DataSync")
        Dim item = menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "DataSync...")
        Dim sync_record = Path.Combine(ProgramBehindTheCheck.ProgramFolder, "..", "DataSync", "Req", "sync_record.xml")
        Dim shipped_record = File.ReadAllText(sync_record)
        Dim boxes = MessageBoxAnswerer.Run(
            Sub()
                program.Form.Show()
                item.PerformClick()
                Application.DoEvents()
                Dim window = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.GetType().Name = "FrmDataSyncNew")
                If paste Then CType(window.Controls.Find("MSPaste", True).Single(), Button).PerformClick()
                If select_next IsNot Nothing Then
                    select_next()
                    CType(window.Controls.Find("MSPaste", True).Single(), Button).PerformClick()
                End If
                Try
                    CType(window.Controls.Find(button, True).Single(), Button).PerformClick()
                Finally
                    window.Close()
                    File.WriteAllText(sync_record, shipped_record)
                End Try
            End Sub,
            Function(caption, text) If(text.StartsWith("There are no assets"), DialogResult.Yes, DialogResult.OK))
        ' The window is closed and the main window usable again.
        Assert.DoesNotContain(Application.OpenForms.Cast(Of Form)(), Function(f) f.GetType().Name = "FrmDataSyncNew")
        Assert.True(program.Form.Enabled)
        Return boxes
    End Function

    ''' <summary>A new asset on the site's folder, made through the given data layer as the add-asset window makes it.</summary>
    Private Shared Function NewAsset(program As ProgramBehindTheCheck, pdl As Object, name As String) As String
        Dim template As DataSet = pdl.getAssetTemplate("BELMEMEX", "1", "1", "")
        Dim asset_row As DataRow = template.Tables("asset").NewRow
        asset_row("as_type_code") = 1
        asset_row("as_db_site") = "BELMEMEX"
        asset_row("as_db_id") = 1
        asset_row("user_tag_ident") = name
        asset_row("lc_health_level_id") = 5
        asset_row("asset_org_site") = ProgramBehindTheCheck.SiteCode
        template.Tables("asset").Rows.Add(asset_row)
        Dim place As DataRow = template.Tables("asset_on_segment").NewRow
        place("asset_org_site") = ProgramBehindTheCheck.SiteCode
        place("segment_site") = ProgramBehindTheCheck.SiteCode
        place("segment_uuid") = program.VirtualSegment.ToString
        place("gmt_installed") = "2024-01-01T00:00:00"
        place("lc_ordering_seq") = 1
        place("lc_status") = 1
        place("rstat_type_code") = 1
        template.Tables("asset_on_segment").Rows.Add(place)
        Dim keys As New DataSet
        pdl.createAsset(template, "", ProgramBehindTheCheck.SiteCode, keys)
        Return keys.Tables("keys").Rows(0)("value").ToString
    End Function

End Class
