''' <summary>
''' Asset packages (.pdp): an asset exported through the DataSync menu, behind the licence check as the main program
''' loads the component, over the data layer and the SQL Server stand-in.
''' </summary>
Public Class AssetPackageTests

    ''' <summary>
    ''' Exports the selected asset through DataSync &gt; Export Asset..., then unpacks the .pdp and
    ''' checks three of its tables: the asset row, the site row and the version header.
    ''' </summary>
    <Fact>
    Public Sub AnAssetExportedFromTheMenuIsPackedWithItsSiteAndVersion()
        ' The "N" format gives 32 hex digits with no hyphens, so each run gets its own package
        ' path and folder name. The Finally below removes both whether the test passes or not.
        Dim package = Path.Combine(Path.GetTempPath(), "asset-" & Guid.NewGuid.ToString("N") & ".pdp")
        Dim unpacked = Path.Combine(Path.GetTempPath(), "asset-" & Guid.NewGuid.ToString("N"))
        Try
            ' The Using block disposes the program at the end of the test, before the Finally
            ' deletes the files.
            Using program As New ProgramBehindTheCheck(Global.belmemex.util.AppMode.NetworkDesktop)
                ' What the login gives besides the fixture's: the database's version; the right to export assets.
                program.Form.activeSelection.CurrentDBVersion = "1040.0.0"
                ' The right is granted and the version set before ConstructUIMenus, so the menus
                ' are built from that state.
                program.GrantRights(Global.belmemex.util.agentRightsEnum.EditInvestigation)
                ' Without this call the form's Menu has no "DataSync" entry, and the Single lookup
                ' below throws.
                program.Form.ConstructUIMenus()
                ' NewAsset returns the asset's UUID as a string. It goes into the selection's
                ' asset_UUID and is later compared with the exported row's UUID.ToString.
                Dim asset = program.NewAsset("Pump A")
                ' The asset selected in the site navigator.
                program.Form.activeSelection.NodeType = "asset"
                ' The selection is put into single-select mode before its asset fields are filled
                ' in. The second test repeats the same step.
                program.Form.activeSelection.setSingleSelectMode()
                ' These fields describe the one asset the export works on. Its name matches the
                ' row NewAsset saved, and its segment fields point at the program's virtual
                ' segment on the fixture's site.
                With program.Form.activeSelection.asset
                    .asset_UUID = asset
                    .asset_org_site = ProgramBehindTheCheck.SiteCode
                    .name = "Pump A"
                    .as_db_site = "BELMEMEX"
                    .as_db_id = "1"
                    .as_type_code = "1"
                    .asset_segmentsite = ProgramBehindTheCheck.SiteCode
                    .asset_segment_uuid = program.VirtualSegment.ToString
                    .belmemex_as_type_id = "1"
                End With
                ' Single throws if there is no DataSync menu or more than one. The item lookup
                ' below has the same rule for "Export Asset...".
                Dim menu = program.Form.Menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "DataSync")
                Dim item = menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "Export Asset...")

                ' WithFileDialog answers the export's save dialog with the package path. It
                ' returns each message box shown as "caption|text".
                Dim boxes = WithFileDialog(program, package, Sub() item.PerformClick())

                ' Comparing the whole array means any extra box, such as an error before the
                ' success message, fails the test.
                Assert.Equal({"Single Asset Export|Single Asset Export has completed successfully!"}, boxes)
                ' The package as the import reads it: each table's schema (.pdd) and data (.pdx), the version header.
                Global.belmemex.util.FilesControl.Unzip(package, unpacked)
                ' The schema (.pdd) is read before the data (.pdx), so the rows load into the
                ' columns and types the export declared. Without it, DataSet infers every column
                ' from the XML as a string.
                Dim exported As New DataSet
                exported.ReadXmlSchema(Path.Combine(unpacked, "Export_Asset.pdd"))
                exported.ReadXml(Path.Combine(unpacked, "Export_Asset.pdx"))
                ' The asset's name travels in the user_tag_ident column. Single also proves the
                ' package holds exactly one asset row.
                Assert.Equal("Pump A", exported.Tables("asset").Rows.Cast(Of DataRow).Single()("user_tag_ident"))
                ' Rows(0) is safe here, because the Single above has shown there is exactly one
                ' row.
                Assert.Equal(asset, exported.Tables("asset").Rows(0)("UUID").ToString)
                Dim site As New DataSet
                ' This table is read without its .pdd, so site_code is inferred as a string and
                ' compared with the fixture's site code.
                site.ReadXml(Path.Combine(unpacked, "Export_site.pdx"))
                Assert.Equal(ProgramBehindTheCheck.SiteCode, site.Tables("site").Rows(0)("site_code"))
                Dim version As New DataSet
                version.ReadXml(Path.Combine(unpacked, "version_header.pdx"))
                ' The header carries the CurrentDBVersion set on the selection before the menus
                ' were built.
                Assert.Equal("1040.0.0", version.Tables("db_version_header").Rows(0)("db_version"))
            End Using
        Finally
            ' File.Delete does not throw when the file is absent, so this also runs cleanly when
            ' the export never wrote the package.
            File.Delete(package)
            ' Directory.Delete throws on a missing folder, hence the check. True removes the
            ' unpacked files with the folder.
            If Directory.Exists(unpacked) Then Directory.Delete(unpacked, True)
        End Try
    End Sub

    ''' <summary>
    ''' Exports from the network database, then switches the same program to the local database and
    ''' imports the package there. It checks that the asset, its nameplate value, its test and both
    ''' agents arrive.
    ''' </summary>
    <Fact>
    Public Sub AnAssetExportedOnTheNetworkIsImportedIntoTheTestersLocalDatabase()
        ' Only the package needs cleaning up here; the import works from the package directly,
        ' with no unpacked folder.
        Dim package = Path.Combine(Path.GetTempPath(), "asset-" & Guid.NewGuid.ToString("N") & ".pdp")
        Try
            Using program As New ProgramBehindTheCheck()
                program.Form.activeSelection.CurrentDBVersion = "1040.0.0"
                program.GrantRights(Global.belmemex.util.agentRightsEnum.EditInvestigation)
                program.Form.ConstructUIMenus()
                ' The dictionary sets nameplate value type 96 to 200.0. After the import the local
                ' asset_num_data row for type 96 must hold the same 200.0.
                Dim asset = program.NewAsset("Pump A", New Dictionary(Of Integer, Double) From {{96, 200.0}})
                ' The technician who made the asset's test: an account with a password, saved as the account wizard saves it.
                Dim account As DataSet = program.Pdl.getBelmeMexAgentTemplate()
                ' One empty row is added to the template's table. Rows(0) below is this row only
                ' while the template comes with no rows of its own.
                account.Tables("q_belmemex_belmemex_agent").Rows.Add(account.Tables("q_belmemex_belmemex_agent").NewRow())
                ' The password is given as typed. The import is later checked only for copying the
                ' stored bytes unchanged, whatever form the save gives them.
                With account.Tables("q_belmemex_belmemex_agent").Rows(0)
                    .Item("logon") = "tech"
                    .Item("first_name") = "Tom"
                    .Item("last_name") = "Tech"
                    .Item("password") = "Secret123"
                    .Item("status") = 1
                End With
                Dim keys As New DataSet
                ' createBelmeMexAgent returns True on success and fills keys with a "keys" table.
                ' The first row's value holds the new agent's UUID.
                Assert.True(program.Pdl.createBelmeMexAgent(account, keys, False, ProgramBehindTheCheck.SiteCode))
                Dim tech = New Guid(keys.Tables("keys").Rows(0)("value").ToString)
                ' An agent row under the same UUID is also added to the network database, so the
                ' test event inserted next has an agent to point at.
                program.Exec(ProgramBehindTheCheck.NetworkDatabase, "insert into agent (agent_uuid, name, agent_db_site, agent_db_id, agent_type_code, org_agent_site, lc_status, rstat_type_code) values (@uuid, 'tech', @site, 0, 3, @site, 1, 1)",
                             "@uuid", tech, "@site", ProgramBehindTheCheck.SiteCode)
                ' A power test of it, as saved on the network.
                program.Exec(ProgramBehindTheCheck.NetworkDatabase,
                             "insert into belmemex_test_event (asset_UUID, gmt_event, test_type_id, belmemex_as_sect_id, asset_org_site, belmemex_tech_class_id, measurement_source, baseline, lc_test_status, UUID, agent_uuid, org_agent_site, test_loc_item_id, rstat_type_code) values (@asset, '2026-12-01 10:00:00', 13, 1, @site, 2, 1, 0, 1, newid(), @agent, @site, 1, 1)",
                             "@asset", New Guid(asset), "@site", ProgramBehindTheCheck.SiteCode, "@agent", tech)
                ' The asset selected in the site navigator, exported from the DataSync menu.
                program.Form.activeSelection.NodeType = "asset"
                ' The asset is selected in single-select mode, the same way as in the first test.
                program.Form.activeSelection.setSingleSelectMode()
                ' The same asset fields as the first test. The export reads the selection, not the
                ' UUID alone.
                With program.Form.activeSelection.asset
                    .asset_UUID = asset
                    .asset_org_site = ProgramBehindTheCheck.SiteCode
                    .name = "Pump A"
                    .as_db_site = "BELMEMEX"
                    .as_db_id = "1"
                    .as_type_code = "1"
                    .asset_segmentsite = ProgramBehindTheCheck.SiteCode
                    .asset_segment_uuid = program.VirtualSegment.ToString
                    .belmemex_as_type_id = "1"
                End With
                ' The inline assertion requires the export's only box to be its success message
                ' before the program switches databases.
                Assert.Equal({"Single Asset Export|Single Asset Export has completed successfully!"}, WithFileDialog(program, package, Sub() DataSyncMenu(program, "Export Asset...").PerformClick()))

                ' Off the network the tester works on its local database (its site's folder down-synced before).
                Dim folder = Guid.NewGuid
                ' A virtual segment named 'Plant' is linked to the fixture's site in the local
                ' database. It becomes the import's target folder, and its name appears in the
                ' import's confirmation box.
                program.Exec(ProgramBehindTheCheck.LocalDatabase,
                             "insert into segment (segment_UUID, name, is_virtual, rstat_type_code) values (@sg, 'Plant', 1, 1);" &
                             "insert into segment_on_site (site_code, segment_UUID) values (@site, @sg)",
                             "@sg", folder, "@site", ProgramBehindTheCheck.SiteCode)
                ' The form's private _localPDO and that object's _connectToken are read by
                ' reflection. The token is then handed to the data layer's re-initialisation for
                ' the local mode.
                Dim local_token = ProgramBehindTheCheck.GetField(ProgramBehindTheCheck.GetField(program.Form, "_localPDO"), "_connectToken")
                ' PassCheck receives the form and the FieldTesterLocal mode before the data layer
                ' is re-initialised in that same mode.
                PassCheck(program.Form, Global.belmemex.util.AppMode.FieldTesterLocal)
                ' From here program.Pdl works in FieldTesterLocal mode, which is why every check
                ' after the import queries LocalDatabase.
                program.Pdl.inititializePDO(Global.belmemex.util.AppMode.FieldTesterLocal, program.Form.Licensing, Nothing, ProgramBehindTheCheck.ProgramFolder, local_token)
                ' The folder selected in the site navigator, the package imported into it from the DataSync menu.
                program.Form.activeSelection.NodeType = "segment"
                ' The selection is now the local folder inserted above. Its name "Plant" is the
                ' one the confirmation box must show.
                With program.Form.activeSelection.segment
                    .segment_site = ProgramBehindTheCheck.SiteCode
                    .segment_uuid = folder.ToString
                    .name = "Plant"
                End With
                ' The same package written by the export is the one chosen in the import's file
                ' dialog.
                Dim boxes = WithFileDialog(program, package, Sub() DataSyncMenu(program, "Import Asset...").PerformClick())

                ' WithFileDialog answers Yes to the "Do you want" box and OK to the rest. So
                ' exactly two boxes appear: the confirmation, then the success message.
                Assert.Equal({"Single Asset Import|Do you want to Import Asset into this Location - Plant", "Single Asset Import|Single Asset Import has completed successfully!"}, boxes)
                ' The asset keeps the UUID it had on the network, so it is found in the local
                ' database by that same id.
                Assert.Equal("Pump A", program.Scalar(ProgramBehindTheCheck.LocalDatabase, "select user_tag_ident from asset where UUID = @a", "@a", asset))
                Assert.Equal(200.0, CDbl(program.Scalar(ProgramBehindTheCheck.LocalDatabase, "select data_value from asset_num_data where asset_UUID = @a and an_type_code = 96", "@a", asset)))
                ' count(*) comes back as an integer type, so CLng is needed for the comparison
                ' with 1L. Exactly one type-13 event is expected: the one inserted on the network.
                Assert.Equal(1L, CLng(program.Scalar(ProgramBehindTheCheck.LocalDatabase, "select count(*) from belmemex_test_event where asset_UUID = @a and test_type_id = 13", "@a", asset)))
                ' The exporting agent and the test's technician came with the package, the password as the network holds it.
                Assert.Equal("Administrator", program.Scalar(ProgramBehindTheCheck.LocalDatabase, "select logon from belmemex_agent where agent_uuid = @u", "@u", program.AgentUuid))
                ' Both values are cast to Byte() so Assert.Equal compares them element by element.
                ' Equal bytes mean the import copied the stored password as it was, without saving
                ' it again.
                Assert.Equal(CType(program.Scalar(ProgramBehindTheCheck.NetworkDatabase, "select password from belmemex_agent where agent_uuid = @u", "@u", tech), Byte()),
                             CType(program.Scalar(ProgramBehindTheCheck.LocalDatabase, "select password from belmemex_agent where agent_uuid = @u", "@u", tech), Byte()))
                ' Both sides are turned into strings, because the scalar may come back as a Guid
                ' rather than text.
                Assert.Equal(folder.ToString, program.Scalar(ProgramBehindTheCheck.LocalDatabase, "select segment_uuid from asset_on_segment where asset_UUID = @a", "@a", asset).ToString)
            End Using
        Finally
            ' The Using block has already disposed the program when the package is deleted.
            File.Delete(package)
        End Try
    End Sub

    ''' <summary>
    ''' Writes an asset XML file, imports it into the selected network folder, and finds the new
    ''' asset with its serial number and nameplate value.
    ''' </summary>
    <Fact>
    Public Sub AnAssetXmlFileImportedFromTheMenuBecomesAnAssetOfTheFolderWithItsNameplate()
        ' The asset XML file as the import reads it: the asset row (its type and fields) and its nameplate values.
        Dim xml_file = Path.Combine(Path.GetTempPath(), "asset-" & Guid.NewGuid.ToString("N") & ".xml")
        ' The file holds one asset row, one nameplate number of type 96 with value 250, and one
        ' character entry with an empty value.
        File.WriteAllText(xml_file,
            "<asset_import><asset><as_db_site>BELMEMEX</as_db_site><as_db_id>1</as_db_id><as_type_code>1</as_type_code>" &
            "<user_tag_ident>Fan B</user_tag_ident><model_number>M-7</model_number><revision_number>2</revision_number>" &
            "<serial_number>SN-42</serial_number><lc_manu_id>1</lc_manu_id><lc_criticality>2</lc_criticality>" &
            "<lc_user_as_tag>FAN-B</lc_user_as_tag><lc_circuit>C-3</lc_circuit><lc_gmt_receiving>2026-11-02T00:00:00</lc_gmt_receiving></asset>" &
            "<asset_num_data><an_type_code>96</an_type_code><data_value>250</data_value></asset_num_data>" &
            "<asset_chr_data><ac_type_code>0</ac_type_code><data_value></data_value></asset_chr_data></asset_import>")
        ' The Finally deletes the XML file even when the import or an assertion fails.
        Try
            Using program As New ProgramBehindTheCheck(Global.belmemex.util.AppMode.NetworkDesktop)
                program.GrantRights(Global.belmemex.util.agentRightsEnum.EditInvestigation)
                program.Form.ConstructUIMenus()
                ' The site's folder selected in the site navigator.
                program.Form.activeSelection.NodeType = "segment"
                ' The selected folder is the program's virtual segment, which the query below
                ' joins on.
                With program.Form.activeSelection.segment
                    .segment_site = ProgramBehindTheCheck.SiteCode
                    .segment_uuid = program.VirtualSegment.ToString
                    .name = "Plant"
                End With

                ' The "Import XML Asset..." item opens the file dialog that WithFileDialog answers
                ' with the XML file's path.
                Dim boxes = WithFileDialog(program, xml_file, Sub() DataSyncMenu(program, "Import XML Asset...").PerformClick())

                ' This is the same two-box sequence as the package import: the confirmation naming
                ' "Plant", then success.
                Assert.Equal({"Single Asset Import|Do you want to Import Asset into this Location - Plant", "Single Asset Import|Single Asset Import has completed successfully!"}, boxes)
                ' The XML carries no UUID, so the new asset is found by its name joined to its
                ' link with the selected folder.
                Dim asset = program.Scalar(ProgramBehindTheCheck.NetworkDatabase, "select a.UUID from asset a join asset_on_segment s on s.asset_UUID = a.UUID where a.user_tag_ident = 'Fan B' and s.segment_uuid = @sg", "@sg", program.VirtualSegment)
                Assert.Equal("SN-42", program.Scalar(ProgramBehindTheCheck.NetworkDatabase, "select serial_number from asset where UUID = @a", "@a", asset))
                ' The text 250 from the file is read back as the number 250.0 in asset_num_data.
                Assert.Equal(250.0, CDbl(program.Scalar(ProgramBehindTheCheck.NetworkDatabase, "select data_value from asset_num_data where asset_UUID = @a and an_type_code = 96", "@a", asset)))
            End Using
        Finally
            File.Delete(xml_file)
        End Try
    End Sub

    ''' <summary>
    ''' An import whose required nameplate value is out of range must be refused after the
    ''' confirmation, and no asset may be saved.
    ''' </summary>
    <Fact>
    Public Sub AnAssetXmlFileWithARequiredNameplateValueOutsideItsLimitsIsRefused()
        ' Horsepower (required, 0 to 100000 in the asset type's template) given as 200000.
        Dim xml_file = Path.Combine(Path.GetTempPath(), "asset-" & Guid.NewGuid.ToString("N") & ".xml")
        ' Only the type-96 value differs in kind from the accepted file: 200000 instead of 250.
        ' The optional text fields are empty elements.
        File.WriteAllText(xml_file,
            "<asset_import><asset><as_db_site>BELMEMEX</as_db_site><as_db_id>1</as_db_id><as_type_code>1</as_type_code>" &
            "<user_tag_ident>Fan C</user_tag_ident><model_number /><revision_number /><serial_number /><lc_manu_id>1</lc_manu_id>" &
            "<lc_criticality>2</lc_criticality><lc_user_as_tag /><lc_circuit /><lc_gmt_receiving>2026-11-02T00:00:00</lc_gmt_receiving></asset>" &
            "<asset_num_data><an_type_code>96</an_type_code><data_value>200000</data_value></asset_num_data>" &
            "<asset_chr_data><ac_type_code>0</ac_type_code><data_value></data_value></asset_chr_data></asset_import>")
        Try
            Using program As New ProgramBehindTheCheck(Global.belmemex.util.AppMode.NetworkDesktop)
                program.GrantRights(Global.belmemex.util.agentRightsEnum.EditInvestigation)
                program.Form.ConstructUIMenus()
                program.Form.activeSelection.NodeType = "segment"
                With program.Form.activeSelection.segment
                    .segment_site = ProgramBehindTheCheck.SiteCode
                    .segment_uuid = program.VirtualSegment.ToString
                    .name = "Plant"
                End With

                Dim boxes = WithFileDialog(program, xml_file, Sub() DataSyncMenu(program, "Import XML Asset...").PerformClick())

                ' The second box is the refusal, so the success message never appears.
                Assert.Equal({"Single Asset Import|Do you want to Import Asset into this Location - Plant", "Missing XML Entry|Please check your XML entries."}, boxes)
                ' No row with the name "Fan C" exists afterwards, which shows that nothing was
                ' half-saved.
                Assert.Equal(0L, CLng(program.Scalar(ProgramBehindTheCheck.NetworkDatabase, "select count(*) from asset where user_tag_ident = 'Fan C'")))
            End Using
        Finally
            File.Delete(xml_file)
        End Try
    End Sub

    ''' <summary>
    ''' A well-formed XML file without an asset element must get the same refusal as an out-of-range
    ''' value, and leave the asset count unchanged.
    ''' </summary>
    <Fact>
    Public Sub AFileThatIsNotAnAssetXmlIsRefusedAndNoAssetIsSaved()
        ' An XML file of another kind (a plant hierarchy list) chosen in the import's file dialog: it holds no asset table.
        Dim xml_file = Path.Combine(Path.GetTempPath(), "hierarchy-" & Guid.NewGuid.ToString("N") & ".xml")
        ' The root is plant_hierarchy, and there is no asset element anywhere in the file.
        File.WriteAllText(xml_file, "<plant_hierarchy><site><name>Plant</name><user_tag_ident>Fan D</user_tag_ident></site></plant_hierarchy>")
        Try
            Using program As New ProgramBehindTheCheck(Global.belmemex.util.AppMode.NetworkDesktop)
                program.GrantRights(Global.belmemex.util.agentRightsEnum.EditInvestigation)
                program.Form.ConstructUIMenus()
                program.Form.activeSelection.NodeType = "segment"
                With program.Form.activeSelection.segment
                    .segment_site = ProgramBehindTheCheck.SiteCode
                    .segment_uuid = program.VirtualSegment.ToString
                    .name = "Plant"
                End With
                ' The network database may already hold assets, so the test compares counts before
                ' and after instead of expecting zero.
                Dim assets_before = CLng(program.Scalar(ProgramBehindTheCheck.NetworkDatabase, "select count(*) from asset"))

                Dim boxes = WithFileDialog(program, xml_file, Sub() DataSyncMenu(program, "Import XML Asset...").PerformClick())

                ' The message boxes are the same as for a required value outside its limits.
                Assert.Equal({"Single Asset Import|Do you want to Import Asset into this Location - Plant", "Missing XML Entry|Please check your XML entries."}, boxes)
                Assert.Equal(assets_before, CLng(program.Scalar(ProgramBehindTheCheck.NetworkDatabase, "select count(*) from asset")))
            End Using
        Finally
            File.Delete(xml_file)
        End Try
    End Sub

    ''' <summary>
    ''' Single throws when the DataSync menu or the caption is missing or duplicated, so a renamed
    ''' item fails the test at its lookup.
    ''' </summary>
    Private Shared Function DataSyncMenu(program As ProgramBehindTheCheck, caption As String) As MenuItem
        Dim menu = program.Form.Menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "DataSync")
        Return menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = caption)
    End Function

    ''' <summary>
    ''' Opens Asset Export Settings with nothing saved yet and reads the test types and their check
    ''' states. It then tries Change with a priority but no test type selected, and closes without
    ''' saving.
    ''' </summary>
    <Fact>
    Public Sub TheAssetExportSettingsOpenWithEveryTestTypeCheckedAndTakeAPriorityPickedWithNoTestTypeSelected()
        Using program As New ProgramBehindTheCheck(Global.belmemex.util.AppMode.NetworkDesktop)
            program.GrantRights(Global.belmemex.util.agentRightsEnum.EditInvestigation)
            program.Form.ConstructUIMenus()
            ' The item is looked up before Run, so a missing menu entry fails outside the UI
            ' thread.
            Dim item = DataSyncMenu(program, "Asset Export Settings...")
            ' These arrays are filled by the timer's tick and read after Run returns. They stay
            ' Nothing if the window is never seen.
            Dim listed As String() = Nothing, unchecked As String() = Nothing, order_after As String() = Nothing
            ' The click's exception is caught inside the tick handler and stored, so it is
            ' reported by an assertion instead of escaping the message loop.
            Dim failure As Exception = Nothing
            ' The window from the menu with the options as shipped (no export settings saved yet); priority 2 picked in
            ' the priority box while no test type is selected, then Change; the window closed without saving.
            Dim boxes = MessageBoxAnswerer.Run(
                Sub()
                    ' This Windows Forms timer ticks on the UI thread. It polls every 100 ms for
                    ' the settings window while the menu click is still running.
                    Dim timer As New Timer With {.Interval = 100}
                    AddHandler timer.Tick,
                        Sub()
                            ' The window is matched by its type name and must be visible. Until
                            ' then the tick returns and polls again.
                            Dim window = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "FormPDPExportSettings" AndAlso f.Visible)
                            If window Is Nothing Then Return
                            ' Stopping at once means the window is handled on one tick only.
                            timer.Stop()
                            ' Member fetches the window's control through its field name. The list
                            ' is read before anything is changed.
                            Dim list = CType(ProgramBehindTheCheck.Member(window, "testTypeCLB"), CheckedListBox)
                            listed = list.Items.Cast(Of Object)().Select(Function(i) i.ToString).ToArray()
                            ' The indexes of the unchecked items are mapped back to their text. An
                            ' empty result means every test type was checked.
                            unchecked = Enumerable.Range(0, list.Items.Count).Where(Function(i) Not list.GetItemChecked(i)).Select(Function(i) list.Items(i).ToString).ToArray()
                            ' Index 1 is the list's second entry: the priority 2 named in the
                            ' comment above.
                            CType(ProgramBehindTheCheck.Member(window, "testPriorityCB"), ComboBox).SelectedIndex = 1
                            Try
                                CType(ProgramBehindTheCheck.Member(window, "changePriorityBtn"), Button).PerformClick()
                            Catch ex As Exception
                                failure = ex
                            End Try
                            ' The order is read again after Change, to be compared with the order
                            ' first listed.
                            order_after = list.Items.Cast(Of Object)().Select(Function(i) i.ToString).ToArray()
                            window.Close()
                        End Sub
                    ' The timer is disposed right after the click returns. It must therefore start
                    ' before the click, and the settings window must be handled while the click is
                    ' still running.
                    timer.Start()
                    Try
                        ' The main window is shown so that it can be checked afterwards for being
                        ' enabled again.
                        program.Form.Show()
                        item.PerformClick()
                    Finally
                        timer.Dispose()
                    End Try
                End Sub,
                Function(caption, text) DialogResult.Yes)

            ' With no saved settings every test type is exported, so every one is checked.
            Assert.True(listed.Length > 1)
            Assert.Empty(unchecked)
            ' No test type to move: nothing happens.
            Assert.Null(failure)
            Assert.Equal(listed, order_after)
            ' The main window must be enabled again once the settings window has closed.
            Assert.True(program.Form.Enabled, "the main window stayed disabled")
        End Using
    End Sub

    ''' <summary>
    ''' Drives the missing-nameplate dialog directly. It first runs the import's required-field
    ''' check against the asset type's template, then types a value for the one missing field.
    ''' </summary>
    <Fact>
    Public Sub ANumberTypedForAMissingRequiredNameplateValueGoesIntoTheImportedAssetsValues()
        Using program As New ProgramBehindTheCheck(Global.belmemex.util.AppMode.NetworkDesktop)
            ' The package's nameplate values, as its Export_Asset.pdx holds them: the voltage given, the horsepower (required) left out.
            Dim import_ds As New DataSet
            ' Columns.Add with only a name makes string columns, as in a package read without its
            ' schema. The typed value is later stored as text.
            Dim values = import_ds.Tables.Add("asset_num_data")
            For Each column In {"asset_UUID", "an_db_site", "an_db_id", "an_type_code", "eu_db_site", "eu_db_id", "eu_type_code", "data_value"}
                values.Columns.Add(column)
            Next
            ' One row of type 98 with value 460 is given; no type-96 row is given. This is what
            ' makes the required check below fail.
            values.Rows.Add(Guid.NewGuid.ToString, "0000000000000000", "1", "98", "0000000000000000", "0", "244", "460")
            ' The import's check against the motor's template (as checkPDPAgainstRequiredFields runs it), then its dialog.
            Dim data_sync = AppDomain.CurrentDomain.GetAssemblies().Single(Function(a) a.GetName().Name = "DataSync")
            ' Asset type "1" is the type the other tests' assets use. The template's asset_num_tmp
            ' table holds its required nameplate fields.
            Dim template As DataSet = program.Pdl.getAssetTemplateByAsType("1")
            ' The list's element type is taken from the DataSync assembly by name, so the list is
            ' built by reflection and used late-bound.
            Dim missing As Object = Activator.CreateInstance(GetType(List(Of )).MakeGenericType(data_sync.GetType("DataSync.missingNumCharEntry")))
            Dim import_export As Object = Activator.CreateInstance(data_sync.GetType("DataSync.clsImportExport"))
            ' False means a required field is missing from the values. The list "missing" receives
            ' one entry for each such field.
            Assert.False(import_export.compareNumCharReqFieldsWithData(values, template.Tables("asset_num_tmp"), missing, New List(Of String) From {"asset_num_data"}, New List(Of String) From {"16"}))
            ' Exactly one entry: the type-96 value the data leaves out.
            Assert.Equal(1, CInt(missing.Count))
            MessageBoxAnswerer.Run(
                Sub()
                    ' The dialog is built from the data, the template and the missing list. Using
                    ' disposes it once the typed value has been confirmed.
                    Using dialog = CType(Activator.CreateInstance(data_sync.GetType("DataSync.FrmMissingNamePlateInfo"), import_ds, template, missing), Form)
                        ' Show does not block, so the test can fill in and confirm the dialog on
                        ' this same thread.
                        dialog.Show()
                        ' The horsepower typed in and confirmed with Enter.
                        Dim box = CType(dialog.Controls.Find("mainSC", True).Single(), SplitContainer).Panel1.Controls.OfType(Of TextBox)().Single()
                        box.Text = "150"
                        ' OnKeyUp is protected, so it is called by reflection. Passing Enter
                        ' stands in for the key the user presses to confirm.
                        GetType(Control).GetMethod("OnKeyUp", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(box, {New KeyEventArgs(Keys.Enter)})
                    End Using
                End Sub, Function(caption, text) DialogResult.OK)

            ' values is the same table the dialog received inside import_ds. The typed "150" must
            ' now sit in its one type-96 row.
            Assert.Equal(150.0, CDbl(values.Select("an_type_code = 96").Single()("data_value")))
        End Using
    End Sub

    ''' <summary>
    ''' An EAC agent export whose Temp folder has been cleared must throw an IOException instead of
    ''' ending quietly.
    ''' </summary>
    <Fact>
    Public Sub AnEACAgentExportThatCannotWriteItsFilesReportsTheFailure()
        Using program As New ProgramBehindTheCheck(Global.belmemex.util.AppMode.NetworkDesktop)
            Dim data_sync = AppDomain.CurrentDomain.GetAssemblies().Single(Function(a) a.GetName().Name = "DataSync")
            ' This constructor takes the main form, the DataSync assembly's folder and the data
            ' layer. The calls on it are late-bound.
            Dim import_export As Object = Activator.CreateInstance(data_sync.GetType("DataSync.clsImportExport"), program.Form, Path.GetDirectoryName(data_sync.Location), program.Pdl)
            ' The component's folder as freshly installed: no Temp folder to write in.
            Global.belmemex.util.FilesControl.ClearFolder(import_export.TempDir(), True)
            ' ThrowsAny also accepts types derived from IOException, such as
            ' DirectoryNotFoundException.
            Assert.ThrowsAny(Of IOException)(Sub() import_export.exportEACAgentTables(New List(Of String) From {program.AgentUuid.ToString}))
        End Using
    End Sub

    ''' <summary>
    ''' Runs the action on a UI thread, over the program's main window shown, that answers the file dialog with file_name and every message box with Yes/OK;
    ''' gives the message boxes shown, once the main window is usable again; the window named (if any) is confirmed with its button ok_button. The dialog fills its file list from a worker thread: it is answered once it has
    ''' been open a second. It opens in an empty folder of the tests' own.
    ''' </summary>
    Friend Shared Function WithFileDialog(program As ProgramBehindTheCheck, file_name As String, action As Action, Optional window As String = Nothing, Optional ok_button As String = Nothing) As List(Of String)
        ' The dialogs start in a subfolder next to file_name. The full path typed into the dialog
        ' still points at the file itself.
        MessageBoxAnswerer.OpenFileDialogsIn(Path.Combine(Path.GetDirectoryName(file_name), "023_file_dialog"))
        Dim boxes = MessageBoxAnswerer.Run(
            Sub()
                ' Counts the ticks each open file dialog has been seen. Forms are the keys,
                ' because a dialog shown again is the same form.
                Dim ticks As New Dictionary(Of Form, Integer)
                ' 100 ms ticks: the count reaches 10 on the eleventh tick, so a dialog is answered
                ' after about 1.1 s of being open.
                Dim timer As New Timer With {.Interval = 100}
                AddHandler timer.Tick,
                    Sub()
                        ' OpenForms is copied with ToArray because clicking Save or OK closes
                        ' forms while the loop runs.
                        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray
                            ' A window the job opens after the file dialog, confirmed with its OK button.
                            If window IsNot Nothing AndAlso f.GetType.Name = window AndAlso f.Visible Then CType(f.Controls.Find(ok_button, True).Single(), Button).PerformClick()
                            ' DialogForm is the managed form that draws the dialog. Any other
                            ' form, or one that is hidden, is skipped.
                            If f.GetType.Name <> "DialogForm" OrElse Not f.Visible Then Continue For
                            ' The form's private owner field leads to its FileDialog. TryCast
                            ' leaves dialog as Nothing for a DialogForm that belongs to something
                            ' else.
                            Dim dialog = TryCast(f.GetType.GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), FileDialog)
                            If dialog Is Nothing Then Continue For
                            Dim seen As Integer = 0
                            ' TryGetValue leaves seen at 0 for a dialog not seen before. The first
                            ' tick records 1.
                            ticks.TryGetValue(f, seen)
                            ticks(f) = seen + 1
                            ' Only the tick where seen is 10 answers. For example, ticks 1 to 10
                            ' raise the count from 0 to 10, and tick 11 types the path and presses
                            ' the button.
                            If seen <> 10 Then Continue For
                            Dim fields = GetType(FileDialog)
                            ' FileDialog keeps its file name box and its Open/Save button in
                            ' private fields, so both are reached by reflection.
                            CType(fields.GetField("fileNameComboBox", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog), ComboBox).Text = file_name
                            CType(fields.GetField("openSaveButton", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog), Button).PerformClick()
                            ' A file dialog shown again is the same form: its count starts over.
                            ticks.Remove(f)
                        Next
                    End Sub
                timer.Start()
                ' The timer is disposed after the action returns. The action's own dialogs and
                ' boxes therefore have to be answered while it is still running.
                Try
                    program.Form.Show()
                    ' The action runs after the main window is shown, so any dialog it opens has
                    ' that window as its owner.
                    action()
                Finally
                    timer.Dispose()
                End Try
            End Sub,
            Function(caption, text) If(text.StartsWith("Do you want"), DialogResult.Yes, DialogResult.OK))
        ' This runs after Run has returned and all boxes are closed. A main window still disabled
        ' at this point means some dialog left it that way.
        Assert.True(program.Form.Enabled, "the main window stayed disabled")
        ' Each message box appears in the order shown, as "caption|text".
        Return boxes
    End Function

End Class
