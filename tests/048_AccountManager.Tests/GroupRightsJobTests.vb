''' <summary>
''' The group rights job through the account manager as the main program loads it (account-manager mode, behind the
''' licence check): a group's rights set in its rights window (the rights set-up lists from the schema) and read back by
''' the main program's rights check, over the data layer and the SQL Server stand-in.
''' </summary>
Public Class GroupRightsJobTests

    ''' <summary>
    ''' The first test seeds a group holding the signed-in account before start-up, then makes a
    ''' second group in the wizard, adds the same account to it and ticks composeMsgs in its rights
    ''' window, so the rights check afterwards sees that right and no unticked one.
    ''' </summary>
    <Fact>
    Public Sub RightsTickedInTheGroupRightsWindowAreSavedAndGrantedToTheGroupsAccounts()
        Using program As New ProgramBehindTheCheck()
            ' Group 1 is entered in all three tables (the group, the group on the test site, and
            ' the account on the group); the "@site"/"@uuid" pairs after the SQL are parameter
            ' names and values.
            program.Exec("insert into agent_group (agent_group_id, belmemex_agent_group_type_id, name, group_description) values (1, 0, 'Administrators', '');" &
                         "insert into agent_group_on_site (agent_group_id, site_code, agent_group_name, group_description) values (1, @site, 'Administrators', '');" &
                         "insert into agent_on_group (agent_group_id, agent_uuid, org_agent_site) values (1, @uuid, @site)",
                         "@site", ProgramBehindTheCheck.SiteCode, "@uuid", program.AgentUuid)
            ' Role type code "0" matches the ag_role_type_code the fixture gives the
            ' administrator, and it is set before the components start.
            program.Form.activeSelection.agent.agent_role_type_code = "0"
            ' Starting the components opens the account navigator as an MDI child; the next line
            ' needs exactly one such window, or Single throws.
            program.StartUpComponents()
            ' The wizard is started with the Plant site chosen in the navigator, as its user would
            ' choose it first.
            SelectNode(program.Form.MdiChildren.Single(Function(f) f.GetType().Name = "frmListManager"), "Sites", "Plant")
            ' Filled inside the rights-window handler and checked only after Run returns; it stays
            ' Nothing if that window never opens, which fails the category assertion.
            Dim categories As String() = Nothing
            ' Every message box is answered OK and returned as "caption|text", as the first
            ' assertion after Run shows; the handler below drives each window the wizard opens.
            Dim boxes = MessageBoxAnswerer.Run(
                Sub() program.AccountManager.methodInterface("creategroupwizard", Nothing), Function(caption, text) DialogResult.OK,
                Sub(window)
                    ' Windows are told apart by type name, so one handler can serve the wizard and
                    ' the two windows it opens.
                    Select Case window.GetType().Name
                        Case "frmCreateGroupWizard"
                            Find(Of TextBox)(window, "txtBoxDisplayName").Text = "Messengers"
                            Click(window, "btnNext")
                            ' Single requires exactly one radio button reading "Local Group" in
                            ' the panel.
                            Find(Of Control)(window, "PanelGroupTypes").Controls.OfType(Of RadioButton)().Single(Function(r) r.Text = "Local Group").Checked = True
                            Click(window, "btnCreate")
                            ' Add Accounts and Edit Group each open a window handled by its own
                            ' Case below; Cancel then closes the wizard once the group is made.
                            Click(window, "btnAddAccounts")
                            Click(window, "btnEditGroup")
                            Click(window, "btnCancel")
                        Case "FormAgentOnGroupfromgroup"
                            ' Ticks the signed-in administrator as a member of the new group,
                            ' which is what lets the rights check see the group's rights.
                            Find(Of Control)(window, "PanelGroupsList").Controls.OfType(Of CheckBox)().Single(Function(c) c.Text = "Administrator").Checked = True
                            Click(window, "ButtonOK")
                        Case "FormGroupRights"
                            Dim category_list = Find(Of ListBox)(window, "rightsGroupLB")
                            ' The category names are copied before one is selected, so their order
                            ' can be asserted after Run.
                            categories = category_list.Items.Cast(Of Object)().Select(Function(i) i.ToString).ToArray()
                            ' If "Messages" were missing, IndexOf would give -1, leaving no
                            ' category selected and composeMsgs not in the rights list.
                            category_list.SelectedIndex = Array.IndexOf(categories, "Messages")
                            Dim rights_list = Find(Of CheckedListBox)(window, "rightsCLB")
                            ' The right is found by its text, so the test does not depend on its
                            ' position within the category.
                            For i = 0 To rights_list.Items.Count - 1
                                If rights_list.Items(i).ToString = "composeMsgs" Then rights_list.SetItemChecked(i, True)
                            Next
                            Click(window, "ButtonOK")
                    End Select
                End Sub)

            ' Exactly one box is expected: the confirmation after OK, with no error boxes along
            ' the way.
            Assert.Equal({"Rights Update Status|Group rights updated successfully"}, boxes)
            ' "Show All" heads the list ahead of the seven rights categories.
            Assert.Equal({"Show All", "Assets", "Tests", "Messages", "Schedules", "Models and Warnings", "Administration", "User Interface"}, categories)
            ' The main program's rights check of the signed-in account, from its groups as the login reads them.
            Dim rights As New Global.belmemex.util.selection.AgentRights
            ' The check reads the account's groups through the same data layer and the main
            ' window's selection, as the main program does.
            rights.setpdoRef(program.Pdl)
            rights.setActiveSelectionRef(program.Form.activeSelection)
            ' initialize has to succeed before checkRights results mean anything.
            Assert.True(rights.initialize())
            Assert.True(rights.checkRights(Global.belmemex.util.agentRightsEnum.composeMsgs))
            ' A right that was not ticked stays ungranted, so only the ticked right was saved.
            Assert.False(rights.checkRights(Global.belmemex.util.agentRightsEnum.MessageDelete))
        End Using
    End Sub

    ''' <summary>
    ''' Same walk as the first test, without the seeded group, ending in Cancel in the rights
    ''' window.
    ''' </summary>
    <Fact>
    Public Sub RightsTickedInTheGroupRightsWindowAreNotSavedWhenItIsCancelled()
        Using program As New ProgramBehindTheCheck()
            program.Form.activeSelection.agent.agent_role_type_code = "0"
            program.StartUpComponents()
            SelectNode(program.Form.MdiChildren.Single(Function(f) f.GetType().Name = "frmListManager"), "Sites", "Plant")
            Dim boxes = MessageBoxAnswerer.Run(
                Sub() program.AccountManager.methodInterface("creategroupwizard", Nothing), Function(caption, text) DialogResult.OK,
                Sub(window)
                    Select Case window.GetType().Name
                        Case "frmCreateGroupWizard"
                            Find(Of TextBox)(window, "txtBoxDisplayName").Text = "Messengers"
                            Click(window, "btnNext")
                            Find(Of Control)(window, "PanelGroupTypes").Controls.OfType(Of RadioButton)().Single(Function(r) r.Text = "Local Group").Checked = True
                            Click(window, "btnCreate")
                            Click(window, "btnAddAccounts")
                            Click(window, "btnEditGroup")
                            Click(window, "btnCancel")
                        Case "FormAgentOnGroupfromgroup"
                            Find(Of Control)(window, "PanelGroupsList").Controls.OfType(Of CheckBox)().Single(Function(c) c.Text = "Administrator").Checked = True
                            Click(window, "ButtonOK")
                        Case "FormGroupRights"
                            Dim category_list = Find(Of ListBox)(window, "rightsGroupLB")
                            category_list.SelectedIndex = category_list.Items.Cast(Of Object)().Select(Function(i) i.ToString).ToList().IndexOf("Messages")
                            Dim rights_list = Find(Of CheckedListBox)(window, "rightsCLB")
                            For i = 0 To rights_list.Items.Count - 1
                                If rights_list.Items(i).ToString = "composeMsgs" Then rights_list.SetItemChecked(i, True)
                            Next
                            ' Cancel in place of OK: the ticked right must not reach the database.
                            Click(window, "ButtonCancel")
                    End Select
                End Sub)

            ' Cancel leaves the group's rights as they were: nothing saved, no message.
            Assert.Empty(boxes)
            Dim rights As New Global.belmemex.util.selection.AgentRights
            rights.setpdoRef(program.Pdl)
            rights.setActiveSelectionRef(program.Form.activeSelection)
            Assert.True(rights.initialize())
            ' The ticked right is not granted, so the cancel saved nothing.
            Assert.False(rights.checkRights(Global.belmemex.util.agentRightsEnum.composeMsgs))
        End Using
    End Sub

End Class
