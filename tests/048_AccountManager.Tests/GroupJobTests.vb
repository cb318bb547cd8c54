''' <summary>
''' The account manager's group jobs through its component as the main program loads it (account-manager mode, behind
''' the licence check), its windows driven as their user drives them, over the data layer and the SQL Server stand-in.
''' </summary>
Public Class GroupJobTests

    <Fact>
    Public Sub AGroupCreatedInTheWizardIsSavedOnItsSiteWithTheAccountPutIntoIt()
        Using program As New ProgramBehindTheCheck()
            ' The signed-in administrator's role, as the login gives it (global administrator).
            program.Form.activeSelection.agent.agent_role_type_code = "0"
            program.StartUpComponents()
            SelectNode(program.Form.MdiChildren.Single(Function(f) f.GetType().Name = "frmListManager"), "Sites", "Plant")
            ' An account just made on the site, in no group yet (the site has none).
            MessageBoxAnswerer.Run(
                Sub() program.AccountManager.methodInterface("createagentwizard", Nothing), Function(caption, text) DialogResult.OK,
                Sub(wizard)
                    AccountJobTests.FillAccount(wizard, "newbie", "Secret123")
                    Find(Of Control)(wizard, "PanelAccountTypes").Controls.OfType(Of RadioButton)().Single(Function(r) r.Text = "User").Checked = True
                    Click(wizard, "btnCreate")
                    Click(wizard, "btnCancel")
                End Sub)
            Dim newbie = program.Scalar("select agent_uuid from belmemex_agent where logon = 'newbie'").ToString
            Dim windows As New List(Of String)
            Dim boxes = MessageBoxAnswerer.Run(
                Sub() program.AccountManager.methodInterface("creategroupwizard", Nothing), Function(caption, text) DialogResult.OK,
                Sub(window)
                    ' The navigator then selects the new group, whose view shows its loading splash for a moment.
                    If window.GetType().Name <> "loadingSplashScreen" Then windows.Add(window.GetType().Name)
                    Select Case window.GetType().Name
                        Case "frmCreateGroupWizard"
                            Find(Of TextBox)(window, "txtBoxDisplayName").Text = "Testers"
                            Find(Of TextBox)(window, "txtBoxDescription").Text = "Plant testers"
                            Click(window, "btnNext")
                            Find(Of Control)(window, "PanelGroupTypes").Controls.OfType(Of RadioButton)().Single(Function(r) r.Text = "Local Group").Checked = True
                            Click(window, "btnCreate")
                            ' The last page (accounts and rights of the new group) follows the creation.
                            Assert.True(Find(Of Control)(window, "PanelAssignSites").Visible, "last page not shown")
                            Click(window, "btnAddAccounts")
                            Click(window, "btnCancel")
                        Case "FormAgentOnGroupfromgroup"
                            ' The accounts the administrator may put in the group, each a check box.
                            Find(Of Control)(window, "PanelGroupsList").Controls.OfType(Of CheckBox)().Single(Function(c) c.Text = "newbie").Checked = True
                            Click(window, "ButtonOK")
                    End Select
                End Sub)

            Assert.Empty(boxes)
            Assert.Equal({"frmCreateGroupWizard", "FormAgentOnGroupfromgroup"}, windows)
            Dim group_id = program.Scalar("select agent_group_id from agent_group where name = 'Testers' and group_description = 'Plant testers' and belmemex_agent_group_type_id = 0")
            Assert.NotNull(group_id)
            Assert.Equal(1, CInt(group_id))
            Assert.Equal(ProgramBehindTheCheck.SiteCode, program.Scalar("select site_code from agent_group_on_site where agent_group_id = @g", "@g", group_id))
            Assert.Equal(newbie, program.Scalar("select agent_uuid from agent_on_group where agent_group_id = @g", "@g", group_id).ToString, ignoreCase:=True)
            ' The main program's look-up of the account's groups, as its log-in reads them, finds the group on its site.
            Dim groups As DataSet = program.Pdl.getAgentOnGroupList(ProgramBehindTheCheck.SiteCode, "", newbie)
            Assert.Equal({"Testers"}, groups.Tables("q_belmemex_agent_on_group").Rows.Cast(Of DataRow)().Select(Function(r) r("agent_group_name").ToString).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub AGroupCreatedInTheEnterpriseGroupWizardIsSavedAsAnEnterpriseGroup()
        Using program As New ProgramBehindTheCheck()
            program.Form.activeSelection.agent.agent_role_type_code = "0"
            program.StartUpComponents()
            Dim boxes = MessageBoxAnswerer.Run(
                Sub() program.AccountManager.methodInterface("createenterprisegroupwizard", Nothing), Function(caption, text) DialogResult.OK,
                Sub(window)
                    If window.GetType().Name <> "frmCreateGroupWizard" Then Exit Sub
                    Find(Of TextBox)(window, "txtBoxDisplayName").Text = "Managers"
                    Click(window, "btnNext")
                    ' The wizard offers the enterprise type only: the user picks none.
                    Click(window, "btnCreate")
                    Click(window, "btnCancel")
                End Sub)

            Assert.Empty(boxes)
            Assert.Equal(1, CInt(program.Scalar("select belmemex_agent_group_type_id from agent_group where name = 'Managers'")))
        End Using
    End Sub

End Class
