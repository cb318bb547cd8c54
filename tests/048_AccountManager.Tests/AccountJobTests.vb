''' <summary>
''' The account manager's jobs through its component as the main program loads it (account-manager mode, behind the
''' licence check), its windows driven as their user drives them, over the data layer and the SQL Server stand-in.
''' </summary>
Public Class AccountJobTests

    ''' <summary>
    ''' Starts the program's components and returns the navigator window, found by its runtime type
    ''' name among the main window's MDI children. Single throws unless exactly one such child is
    ''' open. Some callers use the returned form with SelectNode to pick Sites &gt; Plant before
    ''' opening a job. Others ignore it and call this only to start the components.
    ''' </summary>
    Private Shared Function Navigator(program As ProgramBehindTheCheck) As Form
        program.StartUpComponents()
        Return program.Form.MdiChildren.Single(Function(f) f.GetType().Name = "frmListManager")
    End Function

    ''' <summary>Fills the create-account wizard's first page and asks for the next.</summary>
    Friend Shared Sub FillAccount(wizard As Form, logon As String, password As String)
        ' Both password boxes get the same value, so a refusal seen by the callers comes from the
        ' logon or the password policy and not from a mismatch between them.
        Find(Of TextBox)(wizard, "txtBoxLogonID").Text = logon
        Find(Of TextBox)(wizard, "txtBoxDisplayName").Text = "Bo Tester"
        Find(Of TextBox)(wizard, "txtBoxFirstName").Text = "Bo"
        Find(Of TextBox)(wizard, "txtBoxLastName").Text = "Tester"
        Find(Of TextBox)(wizard, "txtBoxPWord").Text = password
        Find(Of TextBox)(wizard, "txtBoxConfPWord").Text = password
        ' Checked before the click, so a wizard that isn't showing its first-page button fails
        ' here with "Next hidden" instead of at a later, unrelated assertion.
        Assert.True(Find(Of Button)(wizard, "btnNext").Visible, "Next hidden")
        ' Next either moves the wizard on or leaves it on the first page behind a message box.
        ' Callers tell the two apart by the panel that is visible and by the boxes the answerer
        ' collects.
        Click(wizard, "btnNext")
    End Sub

    <Fact>
    Public Sub TheCreateAccountWizardRefusesALogonInUse()
        Using program As New ProgramBehindTheCheck()
            SelectNode(Navigator(program), "Sites", "Plant")
            ' The action opens the create-account wizard through the component's command. Every
            ' message box gets OK, and the handler drives the wizard form it is given. The
            ' returned list holds the boxes that were shown.
            Dim boxes = MessageBoxAnswerer.Run(
                Sub() program.AccountManager.methodInterface("createagentwizard", Nothing), Function(caption, text) DialogResult.OK,
                Sub(wizard)
                    ' "Administrator" is the logon of the account the program starts with, so the
                    ' wizard must refuse it on its first page.
                    FillAccount(wizard, "Administrator", "Secret123")
                    ' Still on the first page: no account type to choose, no Create.
                    Assert.True(Find(Of Control)(wizard, "PanelAgentInformation").Visible)
                    Click(wizard, "btnCancel")
                End Sub)
            ' Exactly one box, the refusal, is shown; cancelling the wizard adds none.
            Assert.Equal(1, boxes.Count)
            ' StartsWith checks only the opening of the refusal, so any text the message adds
            ' after that sentence doesn't matter.
            Assert.StartsWith("|Sorry, the logon ID that you have chosen is already in use.", boxes(0))
            ' The seeded account is still the only row, so nothing was written for the refused
            ' logon.
            Assert.Equal(1, CInt(program.Scalar("select count(*) from belmemex_agent")))
        End Using
    End Sub

    <Fact>
    Public Sub AnAccountCreatedThroughTheWizardIsSavedWithItsSite()
        Using program As New ProgramBehindTheCheck()
            SelectNode(Navigator(program), "Sites", "Plant")
            Dim boxes = MessageBoxAnswerer.Run(
                Sub() program.AccountManager.methodInterface("createagentwizard", Nothing), Function(caption, text) DialogResult.OK,
                Sub(wizard)
                    FillAccount(wizard, "newbie", "Secret123")
                    ' The account-type radio buttons are matched by their text; Single fails if
                    ' "User" is missing or appears twice.
                    Find(Of Control)(wizard, "PanelAccountTypes").Controls.OfType(Of RadioButton)().Single(Function(r) r.Text = "User").Checked = True
                    Click(wizard, "btnCreate")
                    ' The last page (sites and groups) follows the creation; its Finish closes the wizard.
                    Assert.True(Find(Of Control)(wizard, "PanelAssignSites").Visible)
                    Click(wizard, "btnCancel")
                End Sub)
            Assert.Empty(boxes)
            ' The filter uses the logon and both names that FillAccount typed. A missing row
            ' leaves uuid empty, and the next assertion fails.
            Dim uuid = program.Scalar("select agent_uuid from belmemex_agent where logon = 'newbie' and first_name = 'Bo' and last_name = 'Tester'")
            Assert.NotNull(uuid)
            ' Besides its own row, the account gets a row in agent named after its logon.
            Assert.Equal("newbie", program.Scalar("select name from agent where agent_uuid = @u", "@u", uuid))
            ' 2 is the role code this test expects for the "User" choice made on the wizard's
            ' second page.
            Assert.Equal(2, CInt(program.Scalar("select ag_role_type_code from agent_role where agent_uuid = @u", "@u", uuid)))
            ' The site selected in the navigator before the wizard opened (Plant) becomes the
            ' account's site.
            Assert.Equal(ProgramBehindTheCheck.SiteCode, program.Scalar("select site_code from agent_on_site where agent_uuid = @u", "@u", uuid))
            ' The log-in dialog's look-up finds the account on its site with the password typed, not with another.
            Dim logon As DataSet = program.Pdl.getBelmeMexLogonSiteList(1008, "newbie", "Secret123", "0")
            ' The uuid comes back from the database as a Guid. Comparing both sides as strings
            ' with case ignored avoids differences in how the two sources format it.
            Assert.Equal(uuid.ToString, logon.Tables("q_belmemex_agent_on_site_list").Rows.Cast(Of DataRow)().Single()("agent_uuid").ToString, ignoreCase:=True)
            Dim wrong As DataSet = program.Pdl.getBelmeMexLogonSiteList(1008, "newbie", "Secret124", "0")
            ' A wrong password passes as refused in any of three forms: no data set, no result
            ' table, or an empty table. OrElse stops at the first true test, so the later ones
            ' never touch a missing set or table.
            Assert.True(wrong Is Nothing OrElse Not wrong.Tables.Contains("q_belmemex_agent_on_site_list") OrElse wrong.Tables("q_belmemex_agent_on_site_list").Rows.Count = 0)
        End Using
    End Sub

    <Fact>
    Public Sub AnAccountEditedInItsWindowIsSaved()
        Using program As New ProgramBehindTheCheck()
            Navigator(program)
            ' As the navigator's "edit account" link sends it: the account's own list.
            Dim edit As New Global.belmemex.util.accountInterfaceObject With {.interfaceDataSet = program.Pdl.getBelmeMexAgentList(program.AgentUuid.ToString)}
            program.AccountManager.internalMethodInterface("editpdmaagent", edit)
            ' The edit window is looked up after the command returns, so it is still open and is
            ' driven outside the answerer's handler. The handler passed below closes any form it
            ' is given.
            Dim window = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.GetType().Name = "formEditBelmeMexAgent")
            Dim boxes = MessageBoxAnswerer.Run(
                Sub()
                    Find(Of TextBox)(window, "txtBoxFirstName").Text = "Adele"
                    Click(window, "btnOK")
                End Sub, Function(caption, text) DialogResult.OK,
                Sub(f) f.Close())
            Assert.Empty(boxes)
            Assert.Equal("Adele", program.Scalar("select first_name from belmemex_agent where agent_uuid = @u", "@u", program.AgentUuid))
            ' The logon is unchanged, so OK saved only the field that was edited.
            Assert.Equal("Administrator", program.Scalar("select logon from belmemex_agent where agent_uuid = @u", "@u", program.AgentUuid))
        End Using
    End Sub

    <Fact>
    Public Sub AnAccountDeactivatedInItsStatusWindowIsSavedInactive()
        Using program As New ProgramBehindTheCheck()
            Navigator(program)
            Dim account As New Global.belmemex.util.accountInterfaceObject With {.interfaceDataSet = program.Pdl.getBelmeMexAgentList(program.AgentUuid.ToString)}
            Dim boxes = MessageBoxAnswerer.Run(
                Sub() program.AccountManager.internalMethodInterface("editpdmaagent_status", account), Function(caption, text) DialogResult.OK,
                Sub(prompt)
                    ' The seeded account starts active, so one click turns it inactive.
                    Dim active = Find(Of CheckBox)(prompt, "CheckBoxActive")
                    Assert.True(active.Checked)
                    ' Clicked as its user clicks it.
                    GetType(CheckBox).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(active, {EventArgs.Empty})
                    ' The status change must enable Apply; if it doesn't, the window has not seen
                    ' the click.
                    Assert.True(Find(Of Button)(prompt, "ButtonApply").Enabled, "Apply not enabled")
                    Click(prompt, "ButtonOK")
                End Sub)
            Assert.Empty(boxes)
            ' 0 is the status this test expects for an inactive account.
            Assert.Equal(0, CInt(program.Scalar("select status from belmemex_agent where agent_uuid = @u", "@u", program.AgentUuid)))
        End Using
    End Sub

    ''' <summary>Opens the server settings from the component's command, as its menu does.</summary>
    Private Shared Function ServerSettings(program As ProgramBehindTheCheck, handler As Action(Of Form)) As List(Of String)
        Navigator(program)
        ' Navigator starts the components first. The returned boxes are the ones shown while the
        ' settings window runs.
        Return MessageBoxAnswerer.Run(Sub() program.AccountManager.methodInterface("pdmaserversettingsmanager", Nothing), Function(caption, text) DialogResult.OK, handler)
    End Function

    <Fact>
    Public Sub AServerKeyIsRefusedAndTheServersLicenceLeftAsItWas()
        Using program As New ProgramBehindTheCheck()
            ' Scalar gives the first column of the first row. The snapshot is compared again after
            ' the refused key to prove the licence row was not touched.
            Dim before = program.Scalar("select data_value from db_info")
            Dim boxes = ServerSettings(program,
                Sub(settings)
                    Find(Of TextBox)(settings, "serverInfoCoNameTB").Text = "Plant Co"
                    ' All six key segment boxes get the same five characters, a key the window
                    ' must refuse with the licence message below.
                    For i = 1 To 6
                        Find(Of TextBox)(settings, "textSeg" & i).Text = "A1B2C"
                    Next
                    Click(settings, "submitServerInfoBtn")
                    settings.Close()
                End Sub)
            ' The answerer reports each box as caption and text joined by "|". An array compare
            ' also proves that no other box was shown.
            Assert.Equal({"MCEGold|Please check your License information and click the 'Submit' button again."}, boxes)
            Assert.Equal(before, program.Scalar("select data_value from db_info"))
        End Using
    End Sub

    <Fact>
    Public Sub ThePasswordPolicySetInTheServerSettingsIsSavedInDbInfoAndRefusesWhatItForbids()
        Using program As New ProgramBehindTheCheck()
            Dim boxes = ServerSettings(program,
                Sub(settings)
                    ' The policy asks for a minimum length of 9 and a minimum of 2 digits.
                    Find(Of TextBox)(settings, "minLengthTB").Text = "9"
                    Find(Of TextBox)(settings, "minNumbersTB").Text = "2"
                    Click(settings, "applyPasswordBtn")
                    settings.Close()
                End Sub)
            Assert.Equal({"Password Status|Password requirements updated successfully"}, boxes)

            ' The create-account wizard reads the policy back from db_info and refuses a password outside it.
            SelectNode(Navigator(program), "Sites", "Plant")
            boxes = MessageBoxAnswerer.Run(
                Sub() program.AccountManager.methodInterface("createagentwizard", Nothing), Function(caption, text) DialogResult.OK,
                Sub(wizard)
                    ' "secret1" has 7 characters and 1 digit, so it breaks both rules: 7 < 9 and 1
                    ' < 2.
                    FillAccount(wizard, "newbie", "secret1")
                    Assert.True(Find(Of Control)(wizard, "PanelAgentInformation").Visible)
                    Click(wizard, "btnCancel")
                End Sub)
            ' Both broken rules appear in one box, one per line, in the order the policy lists
            ' them.
            Assert.Equal({"Invalid Password|At least 9 characters" & Environment.NewLine & "At least 2 numbers"}, boxes)
        End Using
    End Sub

    <Fact>
    Public Sub APasswordPolicyWithoutExpirationIsSavedWithoutExpiryAlerts()
        Using program As New ProgramBehindTheCheck()
            Dim boxes = ServerSettings(program,
                Sub(settings)
                    ' No expiration (the default of a server without a policy) switches the expiry alerts off.
                    Assert.True(Find(Of CheckBox)(settings, "cbNoExpiration").Checked)
                    ' Only the length is changed, so the expiry settings are saved as the window
                    ' shows them.
                    Find(Of TextBox)(settings, "minLengthTB").Text = "6"
                    Click(settings, "applyPasswordBtn")
                    settings.Close()
                End Sub)
            Assert.Equal({"Password Status|Password requirements updated successfully"}, boxes)
            ' The policy is read back through the data layer, the same path the other jobs use,
            ' rather than straight from db_info.
            Dim policy = New Global.belmemex.util.passwordRequirements().getPasswordRequirements(program.Pdl)
            Assert.Equal(6, policy.minimum_length)
            ' With no expiration, the days and the alert are all saved off or zero.
            Assert.Equal(0, policy.expiration_in_days)
            Assert.False(policy.alert_user_before_password_expires)
            Assert.Equal(0, policy.number_days_alert_user_of_expiration)
        End Using
    End Sub

    <Fact>
    Public Sub TheWindowsAccountImportFindsNoAccountWhereNoDomainAnswers()
        Using program As New ProgramBehindTheCheck()
            SelectNode(Navigator(program), "Sites", "Plant")
            ' As the navigator's "import Windows accounts" link sends it, for user accounts.
            Dim import As New Global.belmemex.util.accountInterfaceObject With {.formManagerAccountType = "2"}
            Dim boxes = MessageBoxAnswerer.Run(
                Sub() program.AccountManager.internalMethodInterface("formwindowsaccountmanager", import), Function(caption, text) DialogResult.OK,
                Sub(window)
                    ' No domain answers the search, so the list stays empty and no box is shown.
                    Click(window, "searchDomainBtn")
                    Assert.Equal(0, Find(Of CheckedListBox)(window, "accountsCLB").Items.Count)
                    window.Close()
                End Sub)
            Assert.Empty(boxes)
            ' Closing the import window with nothing ticked adds no account.
            Assert.Equal(1, CInt(program.Scalar("select count(*) from belmemex_agent")))
        End Using
    End Sub

    <Fact>
    Public Sub AnAccountPutOnAnotherSiteInItsSitesWindowIsSavedOnThatSite()
        Using program As New ProgramBehindTheCheck()
            ' A second site of the enterprise, with its virtual segment.
            Dim depot = "000003F000000002"
            Dim depot_segment = Guid.NewGuid
            ' One batch inserts the site, its virtual segment and their link. Parameters are
            ' passed as name/value pairs, and enterprise 1008 matches the seeded site's
            ' enterprise.
            program.Exec("insert into site (site_code, name, user_tag_ident, st_db_site, st_db_id, st_type_code, rstat_type_code, enterprise_id, lc_virtual_sg) values (@site, 'Depot', 'Depot', @site, 1, 2, 1, 1008, @sg);" &
                         "insert into segment (segment_UUID, name, is_virtual, rstat_type_code) values (@sg, 'Depot', 1, 1);" &
                         "insert into segment_on_site (site_code, segment_UUID) values (@site, @sg)", "@site", depot, "@sg", depot_segment)
            Navigator(program)
            Dim account As New Global.belmemex.util.accountInterfaceObject With {.interfaceDataSet = program.Pdl.getBelmeMexAgentList(program.AgentUuid.ToString)}
            Dim boxes = MessageBoxAnswerer.Run(
                Sub() program.AccountManager.internalMethodInterface("editpdmaagent_sites", account), Function(caption, text) DialogResult.OK,
                Sub(window)
                    ' Site check boxes sit inside nested containers, so AllControls walks the
                    ' whole tree. The Tag filter keeps only boxes that carry a site and leaves out
                    ' the window's other check boxes.
                    Dim sites = AllControls(window).OfType(Of CheckBox)().Where(Function(c) c.Tag IsNot Nothing).ToList()
                    ' The account's own site is ticked, the other one not.
                    Assert.True(sites.Single(Function(c) c.Text = "Plant").Checked)
                    Dim depot_box = sites.Single(Function(c) c.Text = "Depot")
                    Assert.False(depot_box.Checked)
                    ' Ticking Depot adds a site without unticking Plant, so both rows are
                    ' expected.
                    depot_box.Checked = True
                    Click(window, "ButtonOK")
                End Sub)
            Assert.Empty(boxes)
            ' One row each: the new site is added, and the existing Plant row is neither lost nor
            ' duplicated.
            Assert.Equal(1, CInt(program.Scalar("select count(*) from agent_on_site where agent_uuid = @u and site_code = @site", "@u", program.AgentUuid, "@site", depot)))
            Assert.Equal(1, CInt(program.Scalar("select count(*) from agent_on_site where agent_uuid = @u and site_code = @site", "@u", program.AgentUuid, "@site", ProgramBehindTheCheck.SiteCode)))
        End Using
    End Sub

    <Fact>
    Public Sub AccountsPutTogetherOnASiteInTheSitesWindowKeepTheirOwnHomeSites()
        Using program As New ProgramBehindTheCheck()
            ' Two more sites of the enterprise, and a second account whose home site is the Depot.
            Dim depot = "000003F000000002"
            Dim yard = "000003F000000003"
            Dim fitter = Guid.NewGuid
            ' The second account's home site is the Depot. It is written in agent.org_agent_site
            ' and in its agent_on_site row, so the two accounts have different home sites.
            program.Exec("insert into site (site_code, name, user_tag_ident, st_db_site, st_db_id, st_type_code, rstat_type_code, enterprise_id, lc_virtual_sg) values (@depot, 'Depot', 'Depot', @depot, 1, 2, 1, 1008, @sg1), (@yard, 'Yard', 'Yard', @yard, 1, 2, 1, 1008, @sg2);" &
                         "insert into segment (segment_UUID, name, is_virtual, rstat_type_code) values (@sg1, 'Depot', 1, 1), (@sg2, 'Yard', 1, 1);" &
                         "insert into segment_on_site (site_code, segment_UUID) values (@depot, @sg1), (@yard, @sg2);" &
                         "insert into agent (agent_uuid, name, agent_db_site, agent_db_id, agent_type_code, org_agent_site, lc_status, rstat_type_code) values (@uuid, 'fitter', '0000000000000000', 1, 3, @depot, 1, 1);" &
                         "insert into belmemex_agent (agent_uuid, logon, first_name, last_name, rstat_type_code, password, agent_creation_orig, status) values (@uuid, 'fitter', 'Fred', 'Fitter', 1, '', '1', 1);" &
                         "insert into agent_on_site (agent_uuid, site_code, org_agent_site, lc_status, rstat_type_code) values (@uuid, @depot, @depot, 1, 1)",
                         "@depot", depot, "@yard", yard, "@sg1", Guid.NewGuid, "@sg2", Guid.NewGuid, "@uuid", fitter)
            Navigator(program)
            ' Both accounts selected, as the navigator sends a selection of several.
            Dim selection As DataSet = program.Pdl.getBelmeMexAgentList(program.AgentUuid.ToString)
            ' Merge joins the second account's list into the first set. Two rows in the shared
            ' table mean the window receives a selection of two accounts.
            selection.Merge(CType(program.Pdl.getBelmeMexAgentList(fitter.ToString), DataSet))
            Assert.Equal(2, selection.Tables("q_belmemex_belmemex_agent").Rows.Count)
            Dim boxes = MessageBoxAnswerer.Run(
                Sub() program.AccountManager.internalMethodInterface("editpdmaagent_sites", New Global.belmemex.util.accountInterfaceObject With {.interfaceDataSet = selection}), Function(caption, text) DialogResult.OK,
                Sub(window)
                    Dim yard_box = AllControls(window).OfType(Of CheckBox)().Where(Function(c) c.Tag IsNot Nothing).Single(Function(c) c.Text = "Yard")
                    ' Compared as a CheckState because Checked is also true for Indeterminate. An
                    ' indeterminate box, meaning only part of the selection is on the site, would
                    ' fail here.
                    Assert.Equal(CheckState.Unchecked, yard_box.CheckState)
                    yard_box.CheckState = CheckState.Checked
                    Click(window, "ButtonOK")
                End Sub)
            Assert.Empty(boxes)
            ' Reads, for one account, the home site recorded on its new Yard row.
            Dim home_site = Function(uuid As Guid) program.Scalar("select org_agent_site from agent_on_site where agent_uuid = @u and site_code = @site", "@u", uuid, "@site", yard)
            ' Each account keeps its own home site on the shared site: Plant's code for the
            ' administrator and the Depot for the fitter.
            Assert.Equal(ProgramBehindTheCheck.SiteCode, home_site(program.AgentUuid))
            Assert.Equal(depot, home_site(fitter))
        End Using
    End Sub

    <Fact>
    Public Sub ASiteCreatedInTheWizardIsSavedWithItsDatabasesAndFolder()
        Using program As New ProgramBehindTheCheck()
            SelectNode(Navigator(program), "Sites", "Plant")
            ' The wizard opens beside the navigator (not as a dialog).
            Dim site = CreateDepotInTheWizard(program, Sub() program.AccountManager.methodInterface("createsitewizard", Nothing))
            ' A created site must have two site_database rows and one segment link.
            Assert.Equal(2, CInt(program.Scalar("select count(*) from site_database where db_site = @site", "@site", site)))
            Assert.Equal(1, CInt(program.Scalar("select count(*) from segment_on_site where site_code = @site", "@site", site)))
            ' Its edit window (as the navigator's "edit site" link sends it) renames it.
            Dim boxes = MessageBoxAnswerer.Run(
                Sub()
                    ' This time the window is found inside the answerer's action, and no handler
                    ' is passed. The answerer only answers boxes here.
                    program.AccountManager.internalMethodInterface("editsite", New Global.belmemex.util.accountInterfaceObject With {.siteCode = site})
                    Dim window = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.GetType().Name = "formEditSite")
                    Find(Of TextBox)(window, "txtBoxDisplayName").Text = "North Depot"
                    Click(window, "btnOK")
                End Sub, Function(caption, text) DialogResult.OK)
            Assert.Empty(boxes)
            ' The display-name box writes user_tag_ident; site.name keeps what the wizard saved.
            Assert.Equal("North Depot", program.Scalar("select user_tag_ident from site where site_code = @site", "@site", site))
        End Using
    End Sub

    <Fact>
    Public Sub ASiteIsCreatedFromTheMainProgramsAccountsMenuInTheNetworkDesktop()
        ' The server's licence (db_info) holds its licensed sites, as its server key writes them: the wizard's site count reads them.
        Using program As New ProgramBehindTheCheck(mode:=Global.belmemex.util.AppMode.NetworkDesktop)
            ' The menus are built explicitly before they are searched by their text.
            program.Form.ConstructUIMenus()
            Dim menu = program.Form.Menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "Accounts")
            Dim item = menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "Create Site...")
            ' The menu item's PerformClick is passed as the open action, so the same helper drives
            ' the wizard the menu opens.
            CreateDepotInTheWizard(program, AddressOf item.PerformClick)
        End Using
    End Sub

    ''' <summary>Opens the create-site wizard as open does, creates the site "Depot" on its first page and cancels its last
    ''' page (groups and accounts of the new site, which follows the creation); returns the saved site's code.</summary>
    Private Shared Function CreateDepotInTheWizard(program As ProgramBehindTheCheck, open As Action) As String
        Dim boxes = MessageBoxAnswerer.Run(
            Sub()
                ' open may show the wizard by a command or by a menu click. The wizard is then
                ' found among the open forms, since it is not shown as a dialog.
                open()
                Dim wizard = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.GetType().Name = "frmCreateSiteWizard")
                Find(Of TextBox)(wizard, "txtBoxDisplayName").Text = "Depot"
                Click(wizard, "btnCreate")
                ' The last page appears only after a successful creation, so this fails if Create
                ' was refused.
                Assert.True(Find(Of Control)(wizard, "PanelAssignSites").Visible, "last page not shown")
                Click(wizard, "btnCancel")
            End Sub, Function(caption, text) DialogResult.OK)
        Assert.Empty(boxes)
        ' The site is found by the display name typed, active status 1 and enterprise 1008. CStr
        ' keeps a missing result as Nothing for the next check.
        Dim site = CStr(program.Scalar("select site_code from site where user_tag_ident = 'Depot' and rstat_type_code = 1 and enterprise_id = 1008"))
        Assert.NotNull(site)
        Return site
    End Function

    ''' <summary>
    ''' Yields controls depth-first, each control before its children, by recursing lazily through
    ''' nested iterators. Every level of nesting is reached, not only the direct children.
    ''' </summary>
    Private Shared Iterator Function AllControls(parent As Control) As IEnumerable(Of Control)
        For Each c As Control In parent.Controls
            Yield c
            For Each child In AllControls(c)
                Yield child
            Next
        Next
    End Function

End Class
