''' <summary>
''' The account manager's password window through its component as the main program loads it (account-manager mode,
''' behind the licence check), driven as its user drives it, over the data layer and the SQL Server stand-in.
''' </summary>
Public Class SetPasswordJobTests

    <Fact>
    Public Sub APasswordSetForAnAccountMadeInTheWizardIsSavedWithItsDateAndHistory()
        Using program As New ProgramBehindTheCheck()
            ' The password requirements the login gives (the server has no policy).
            program.Form.activeSelection.MCEGoldPasswordReq = New Global.belmemex.util.passwordRequirements
            program.StartUpComponents()
            Dim navigator = program.Form.MdiChildren.Single(Function(f) f.GetType().Name = "frmListManager")
            SelectNode(navigator, "Sites", "Plant")
            Dim boxes = MessageBoxAnswerer.Run(
                Sub() program.AccountManager.methodInterface("createagentwizard", Nothing), Function(caption, text) DialogResult.OK,
                Sub(wizard)
                    AccountJobTests.FillAccount(wizard, "newbie", "Secret123")
                    Find(Of Control)(wizard, "PanelAccountTypes").Controls.OfType(Of RadioButton)().Single(Function(r) r.Text = "User").Checked = True
                    Click(wizard, "btnCreate")
                    Click(wizard, "btnCancel")
                End Sub)
            Assert.Empty(boxes)
            Dim newbie = program.Scalar("select agent_uuid from belmemex_agent where logon = 'newbie'").ToString

            ' The account chosen in the navigator (the component's selection, as its account node sets it), then its
            ' password window as the navigator's link opens it.
            Dim component = program.Form.getComponentRef("AccountManager").GetType().Assembly
            Dim selection = component.GetType("AccountManager.belmemex.accountmanager.clsAccountManagerUtil").GetField("ASI").GetValue(Nothing)
            selection.agent.agent_uuid = newbie
            Dim account As New Global.belmemex.util.accountInterfaceObject With {.interfaceDataSet = program.Pdl.getBelmeMexAgentList(newbie)}
            boxes = MessageBoxAnswerer.Run(
                Sub() program.AccountManager.internalMethodInterface("editpdmaagent_password", account), Function(caption, text) DialogResult.OK,
                Sub(window)
                    Find(Of TextBox)(window, "txtNewPassWord").Text = "Changed456"
                    Find(Of TextBox)(window, "txtConfPassword").Text = "Changed456"
                    Click(window, "ButtonOK")
                End Sub)
            Assert.Empty(boxes)

            ' Read back through the data layer (which decrypts): the new password, the date it was set and its history.
            Dim saved As DataSet = program.Pdl.getBelmeMexAgent(newbie)
            Assert.Equal("Changed456", saved.Tables(0).Rows(0)("password").ToString)
            Dim data_info As New DataSet
            data_info.ReadXml(New StringReader(saved.Tables(0).Rows(0)("data_value").ToString))
            Assert.True(data_info.Tables.Contains("password_info"), "no password_info")
            Assert.NotEqual("", data_info.Tables("password_info").Rows(0)("last_updated_gmt").ToString)
            Assert.Equal({"Secret123", "Changed456"}, data_info.Tables("password_history").Rows.Cast(Of DataRow)().Select(Function(r) r("password").ToString).ToArray())
        End Using
    End Sub

End Class
