''' <summary>
''' The account manager's account window through its component as the main program loads it (account-manager mode,
''' behind the licence check), driven as its user drives it, over the data layer and the SQL Server stand-in.
''' </summary>
Public Class AccountEditJobTests

    <Fact>
    Public Sub AFirstNameAppliedThenChangedBackInItsWindowIsSavedBackWithThePasswordKept()
        Using program As New ProgramBehindTheCheck()
            program.StartUpComponents()
            SelectNode(program.Form.MdiChildren.Single(Function(f) f.GetType().Name = "frmListManager"), "Sites", "Plant")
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

            ' As the navigator's "edit account" link sends it: the account's own list. A new first name applied, then the
            ' old one typed back and saved with OK in the same window.
            Dim edit As New Global.belmemex.util.accountInterfaceObject With {.interfaceDataSet = program.Pdl.getBelmeMexAgentList(newbie)}
            program.AccountManager.internalMethodInterface("editpdmaagent", edit)
            Dim window = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.GetType().Name = "formEditBelmeMexAgent")
            boxes = MessageBoxAnswerer.Run(
                Sub()
                    Find(Of TextBox)(window, "txtBoxFirstName").Text = "Bob"
                    Click(window, "btnApply")
                    Find(Of TextBox)(window, "txtBoxFirstName").Text = "Bo"
                    Click(window, "btnOK")
                End Sub, Function(caption, text) DialogResult.OK,
                Sub(f) f.Close())
            Assert.Empty(boxes)
            Assert.Equal("Bo", program.Scalar("select first_name from belmemex_agent where agent_uuid = @u", "@u", newbie))
            ' Read back through the data layer (which decrypts), and as the log-in dialog looks the account up.
            Assert.Equal("Secret123", program.Pdl.getBelmeMexAgent(newbie).Tables(0).Rows(0)("password").ToString)
            Dim logon As DataSet = program.Pdl.getBelmeMexLogonSiteList(1008, "newbie", "Secret123", "0")
            Assert.Equal(newbie, logon.Tables("q_belmemex_agent_on_site_list").Rows.Cast(Of DataRow)().Single()("agent_uuid").ToString, ignoreCase:=True)
        End Using
    End Sub

End Class
