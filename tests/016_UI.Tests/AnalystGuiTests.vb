Imports UI.belmemex.ui

''' <summary>
''' The simplified Analyst GUI as the main program opens it: a Tester (Stand Alone) login on the local
''' database of mcegold.dbc with the display mode "MCEGold Lite", the steps after the login, then
''' SetupDisplayMode, which runs StartAnalystGUI and docks the container in the main window.
''' </summary>
Public Class AnalystGuiTests

    ''' <summary>
    ''' The Stand Alone log-in with the display mode MCEGold Lite and the steps after it as the main window's
    ''' constructor runs them (the tester's site update, then SetupDisplayMode): the docked container. Its messages go to shown.
    ''' </summary>
    Private Shared Function StartAsTester(form As MainForm, db As LoginDatabase, shown As List(Of String)) As Form
        ' This machine's local database is the stand-in's database (the test's copy of mcegold.dbc).
        Dim dbc_file = Path.Combine(db.DbcFolder, "mcegold.dbc")
        Dim dbc = Global.belmemex.util.General.getEncodedXMLFileWithUnknownEncoding(dbc_file)
        Dim connection = dbc.Tables("connectionstring").Rows(0)
        dbc.Tables("localserver").Rows(0)("server") = connection("server").ToString & "," & connection("port").ToString
        Global.belmemex.util.General.WriteUnicodeEncodedXmlFile(dbc.GetXml, dbc_file)
        ' A tester's local Administrator has no password: the Stand Alone login hides the box and sends none.
        db.Scalar("update belmemex_agent set password = null")

        Dim container As Form = Nothing
        shown.AddRange(MessageBoxAnswerer.Run(
            Sub()
                Dim login = LoginTests.OpenLoginDialog(form, db, Global.belmemex.util.AppMode.Tester)
                ' The tester's serial number, as its licence gives it.
                form.Licensing.SerialNumber = "4660"
                ' The user picks the Stand Alone mode and the display mode MCEGold Lite, then OK.
                Dim modes = CType(GetField(login, "_cboxLoginMode"), ComboBox)
                modes.SelectedItem = modes.Items.Cast(Of Object).Single(Function(i) CInt(i.Tag) = Global.belmemex.util.AppMode.Tester)
                Dim display_modes = CType(GetField(login, "_cboxAnalystDisplayMode"), ComboBox)
                display_modes.SelectedItem = display_modes.Items.Cast(Of Object).Single(Function(i) CInt(i.Tag) = BelmemexDisplayMode.Tester)
                login.LogIntoMceGold()
                Assert.True(login.isLoginOk AndAlso login.loginStatusIsOk)

                Dim app_mode = login.AppModeSelected
                SetField(form, "_appmode", app_mode)
                Invoke(form, "InitializeLocalPdo", app_mode, GetField(form, "_localPDO"))
                Assert.Equal(0, form.RunDatabaseChecksAndUpdates(UIMode.MCEGold))
                form.InitAgentRights()
                form.ReloadPreferences()
                SetField(form, "_fileSaveLocation", New FileSaveLocation(form.AgentPreferences))
                ' The tester's start (InitializeTester) first looks for the tester, a hardware check that ends the
                ' program where no tester or USB key answers; then it records the tester's site, as here.
                Invoke(form, "updateSiteInfoForTesters")
                Invoke(form, "SetupDisplayMode")
                container = form.SimpleContainer.GetContainerForm()
            End Sub, Function(caption, text) DialogResult.OK))
        Return container
    End Function

    <Fact>
    Public Sub TesterLoginWithLiteDisplayMode_DocksTheContainerWithItsHomeScreen()
        Dim form = NewMainForm()
        Using db As New LoginDatabase
            Dim shown As New List(Of String)
            Dim container = StartAsTester(form, db, shown)

            Assert.True(shown.Count = 0, String.Join(" / ", shown))
            Assert.True(form.IsMdiContainer)
            Assert.Same(form, container.MdiParent)
            Assert.Equal(DockStyle.Fill, container.Dock)
            Dim home = container.Controls.Find("mainPanel", True).Single().Controls(0)
            Assert.IsType(Of MCEGoldGUI.Simplified.Home)(home)
            Assert.Single(home.Controls.Find("watchListTree", True))
            Assert.Single(home.Controls.Find("txtSearch", True))
            ' The tester's start records the tester as a site of its enterprise: site code enterprise and serial number in hex.
            Assert.Equal("N", db.Scalar("select template_yn from site where site_code = '000003F000001234'"))
        End Using
    End Sub

    <Fact>
    Public Sub AWatchListOfUntestedAssets_ListsThemOnTheHomeScreen()
        Dim form = NewMainForm()
        Using db As New LoginDatabase
            ' A motor never tested, in a folder of the site and on a watch list (as the user made them).
            Dim motor = Guid.NewGuid.ToString.ToUpper
            db.Scalar("insert into segment (segment_UUID, sg_db_site, sg_db_id, sg_type_code, user_tag_ident, name, rstat_type_code) values (@folder, 'BELMEMEX', 1, 1, 'Line 1', 'Line 1', 1);" &
                      "insert into segment_on_site (site_code, segment_UUID, rstat_type_code) values (@site, @folder, 1);" &
                      "insert into asset (UUID, as_type_code, as_db_site, as_db_id, asset_org_site, user_tag_ident, lc_health_level_id, rstat_type_code) values (@uuid, 1, 'BELMEMEX', 1, @site, 'Feed pump', 5, 1);" &
                      "insert into asset_on_segment (asset_UUID, segment_uuid, gmt_installed, asset_org_site, segment_site, lc_status, rstat_type_code) values (@uuid, @folder, '2024-01-01', @site, @site, 1, 1)",
                      "@uuid", motor, "@site", LoginDatabase.SiteCode, "@folder", Guid.NewGuid.ToString.ToUpper)
            Dim items = $"<NewDataSet><item><asset_org_site>{LoginDatabase.SiteCode}</asset_org_site><asset_UUID>{motor}</asset_UUID><ordering_seq>1</ordering_seq></item></NewDataSet>"
            db.Scalar("insert into belmemex_watch_list (belmemex_agent_uuid, name, is_shared, site_code, data_value, gmt_created, gmt_last_updated, rstat_type_code) values (@agent, 'New motors', 1, @site, @items, '2024-04-01', '2024-04-01', 1)",
                      "@agent", db.AgentUuid, "@site", LoginDatabase.SiteCode, "@items", Text.Encoding.ASCII.GetBytes(items))
            Dim shown As New List(Of String)
            Dim home = StartAsTester(form, db, shown).Controls.Find("mainPanel", True).Single().Controls(0)

            ' The main window shown, the user picks the watch list under its site.
            form.Show()
            Dim tree = CType(home.Controls.Find("watchListTree", True).Single(), TreeView)
            tree.SelectedNode = tree.Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "Plant").Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "New motors")
            Dim assets = CType(home.Controls.Find("assetListView", True).Single(), ListView)
            Assert.Equal({"Feed pump"}, assets.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
            Assert.Equal("", assets.Items(0).SubItems(3).Text)
            CloseProgram(form)
        End Using
    End Sub

End Class
