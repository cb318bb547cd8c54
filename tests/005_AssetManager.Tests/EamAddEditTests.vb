''' <summary>The PdMAEYE (EAM) window of the controller screens: an EAM added to an EAC and read back, saved through the data layer.</summary>
Public Class EamAddEditTests

    ''' <summary>
    ''' The window's add tab (mode 3, on an EAC) saves the new EAM (name, serial, user serial, address, mode) and links it
    ''' to the EAC; opened to edit that EAM (mode 1, as the controller dashboard's "Edit PdMAEYE" opens it) it reads it back.
    ''' </summary>
    <Fact>
    Public Sub AddEam_OnAnEac_IsSavedLinkedAndReadBackForEditing()
        Using program As New ProgramBehindTheCheck()
            Dim eac_uuid = Guid.NewGuid.ToString
            ' The window's type is looked up by its full name in the assembly that defines the
            ' AssetManager object's type. Passing True makes GetType throw when that name is
            ' absent, so a renamed form fails here rather than handing Nothing to CreateInstance.
            Dim window_type = CObj(program.AssetManager).GetType.Assembly.GetType("AssetManager.FormEAMAddEdit", True)
            ' Every message box raised inside the Sub is answered with OK and recorded in shown.
            ' The empty result asserted afterwards means the add tab saved without showing any
            ' message.
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim add As Form = Activator.CreateInstance(window_type)
                    add.Show()
                    ' formInitialize is called late-bound through CObj. In add mode 3 the EAC uuid
                    ' is the sixth argument and the EAM uuid is empty; the edit call below uses
                    ' mode 1, with the EAM uuid fifth and the last two arguments empty.
                    CObj(add).formInitialize(3, program.Pdl, ProgramBehindTheCheck.SiteCode, program.AgentUuid.ToString, "", eac_uuid, ProgramBehindTheCheck.SiteCode)
                    CType(ProgramBehindTheCheck.Member(add, "eamNewNameTB"), TextBox).Text = "Boiler feed EAM"
                    CType(ProgramBehindTheCheck.Member(add, "eamNewSerialNumTB"), TextBox).Text = "EM-3003"
                    CType(ProgramBehindTheCheck.Member(add, "eamNewUserSerialNumTB"), TextBox).Text = "BF-01"
                    CType(ProgramBehindTheCheck.Member(add, "eamNewIPTB"), TextBox).Text = "10.0.0.31"
                    ' Index 1 of the add tab's mode list is the mode that the edit tab shows back
                    ' as "Trio" in the last assertion.
                    CType(ProgramBehindTheCheck.Member(add, "eamNewMultiModeCB"), ComboBox).SelectedIndex = 1
                    ProgramBehindTheCheck.Click(add, "addEAMToEACBtn")
                    add.Close()
                End Sub, Function(caption, text) DialogResult.OK)
            Assert.Empty(shown)

            ' The window makes the new EAM's uuid, so the test finds it through the eam_on_eac
            ' row. The join returns a uuid only if both the eam row and its link to this EAC were
            ' written.
            Dim eam_uuid = program.Scalar("select e.UUID from eam e join eam_on_eac o on o.eam_UUID = e.UUID where o.eac_uuid = @eac", "@eac", eac_uuid).ToString
            Assert.False(String.IsNullOrEmpty(eam_uuid))

            ' The edit window is disposed in Finally, so it is released even when an assertion
            ' throws.
            Dim edit As Form = Activator.CreateInstance(window_type)
            Try
                edit.Show()
                CObj(edit).formInitialize(1, program.Pdl, ProgramBehindTheCheck.SiteCode, program.AgentUuid.ToString, eam_uuid, "", "")
                ' Assert.Equal compares both sequences in order, so each stored value is checked
                ' against the edit text box at the same position in the name list.
                Assert.Equal({"Boiler feed EAM", "EM-3003", "BF-01", "10.0.0.31"},
                             {"eamNameTB", "eamSerialNumTB", "eamUserSerialNumTB", "eamIPTB"}.Select(Function(n) CType(ProgramBehindTheCheck.Member(edit, n), TextBox).Text))
                Assert.Equal("Trio", CType(ProgramBehindTheCheck.Member(edit, "eamMultiModeCB"), ComboBox).SelectedItem.ToString)
            Finally
                edit.Dispose()
            End Try
        End Using
    End Sub

    ''' <summary>The PdMAEYE Controller Dashboard (Assets menu) reads the site's EAC, the EAM on it and the folder the EAM is linked to into its tree.</summary>
    <Fact>
    Public Sub ControllerDashboard_ListsTheSitesEacWithItsEamAndFolder()
        Using program As New ProgramBehindTheCheck()
            Dim eac = Guid.NewGuid, eam = Guid.NewGuid
            program.Exec("insert into eac (UUID, user_serial, user_tag_ident, conn_info, local_ip, rstat_type_code) values (@e, 'EAC-1', 'Main controller', '10.0.0.5', '10.0.0.5', 1)", "@e", eac)
            program.Exec("insert into eac_on_site (eac_UUID, site_code) values (@e, @s)", "@e", eac, "@s", ProgramBehindTheCheck.SiteCode)
            program.Exec("insert into eam (UUID, user_tag_ident, serial, multi_mode, user_serial, conn_info, rstat_type_code) values (@m, 'Motor 7 EAM', 'EM-1007', '0', 'M7', '10.0.0.31', 1)", "@m", eam)
            program.Exec("insert into eam_on_eac (eam_UUID, eac_uuid) values (@m, @e)", "@m", eam, "@e", eac)
            ' The EAM is linked to a folder made by NewFolder, and that folder's name is the
            ' fourth level the tree read below expects.
            program.Exec("insert into eam_on_segment (segment_UUID, eam_uuid, segment_site, rstat_type_code) values (@f, @m, @s, 1)", "@f", program.NewFolder("Compressor house"), "@m", eam, "@s", ProgramBehindTheCheck.SiteCode)
            Dim tree As String = Nothing
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.Form.Show()
                    program.Form.executeMethod("showEACManager", "AssetManager")
                    ' Only the first node is taken at each level (site, EAC, EAM, folder), which
                    ' fits the single row seeded at each level here.
                    Dim site = CType(ProgramBehindTheCheck.Member(ProgramBehindTheCheck.OpenForm("FormEACSiteManager"), "eacTV"), TreeView).Nodes(0)
                    tree = String.Join(">", {site.Text, site.Nodes(0).Text, site.Nodes(0).Nodes(0).Text, site.Nodes(0).Nodes(0).Nodes(0).Text})
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.Empty(shown)
            ' The EAC and EAM levels show their user_tag_ident values ("Main controller", "Motor 7
            ' EAM"), not their serials, and the last level shows the folder's name.
            Assert.Equal("Plant>Main controller>Motor 7 EAM>Compressor house", tree)
        End Using
    End Sub

    ''' <summary>
    ''' The dashboard marks "IP Mismatch" only on the EAM whose address is outside its EAC's filter (10.0.0.0): the one at
    ''' 192.168.1.31, not the one at 10.0.0.31 listed after it.
    ''' </summary>
    <Fact>
    Public Sub ControllerDashboard_MarksIpMismatchOnlyOnTheEamOutsideTheFilter()
        Using program As New ProgramBehindTheCheck()
            Dim eac = Guid.NewGuid
            program.Exec("insert into eac (UUID, user_serial, user_tag_ident, conn_info, local_ip, ip_filter, rstat_type_code) values (@e, 'EAC-1', 'Main controller', '10.0.0.5', '10.0.0.5', '10.0.0.0', 1)", "@e", eac)
            program.Exec("insert into eac_on_site (eac_UUID, site_code) values (@e, @s)", "@e", eac, "@s", ProgramBehindTheCheck.SiteCode)
            For Each unit In {("Far EAM", "EM-1", "192.168.1.31"), ("Near EAM", "EM-2", "10.0.0.31")}
                Dim uuid = Guid.NewGuid
                program.Exec("insert into eam (UUID, user_tag_ident, serial, multi_mode, user_serial, conn_info, rstat_type_code) values (@m, @n, @s, '0', @s, @c, 1)", "@m", uuid, "@n", unit.Item1, "@s", unit.Item2, "@c", unit.Item3)
                program.Exec("insert into eam_on_eac (eam_UUID, eac_uuid) values (@m, @e)", "@m", uuid, "@e", eac)
            Next
            Dim listed As String = Nothing
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.Form.Show()
                    program.Form.executeMethod("showEACManager", "AssetManager")
                    Dim controller = CType(ProgramBehindTheCheck.Member(ProgramBehindTheCheck.OpenForm("FormEACSiteManager"), "eacTV"), TreeView).Nodes(0).Nodes(0)
                    ' The node texts are sorted before joining, so the result does not depend on
                    ' the dashboard's listing order; "Far EAM <IP Mismatch>" sorts before "Near
                    ' EAM".
                    listed = String.Join("|", controller.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).OrderBy(Function(t) t))
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.Empty(shown)
            Assert.Equal("Far EAM <IP Mismatch>|Near EAM", listed)
        End Using
    End Sub

End Class
