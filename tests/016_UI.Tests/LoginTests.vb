Imports UI.belmemex.ui

''' <summary>
''' The login behind the licence check, against the SQL Server stand-in: the login dialog filled from
''' mcegold.dbc, the Network Desktop strategy's SQL login, the agent's password checked by the data
''' layer, then the main window's steps after the login, as its constructor runs them.
''' </summary>
Public Class LoginTests

    ''' <summary>
    ''' The main window as the licence check leaves it (licence for app_mode of the database's
    ''' enterprise; licensed_too: a further mode the licence allows), its seat manager, and the login dialog as OpenLoginScreen makes it, filled from
    ''' the test's copy of mcegold.dbc.
    ''' </summary>
    Friend Shared Function OpenLoginDialog(form As MainForm, db As LoginDatabase, Optional app_mode As Global.belmemex.util.AppMode = Global.belmemex.util.AppMode.NetworkDesktop,
                                           Optional licensed_too As Global.belmemex.util.AppMode = Global.belmemex.util.AppMode.NONE) As LoginDialog
        LoadComponents(form)
        PassCheck(form, app_mode)
        If licensed_too <> Global.belmemex.util.AppMode.NONE Then
            form.Licensing.LicenseDataset.Tables("appmode").Rows.Add(CInt(licensed_too))
            SetField(form, "_licensing", New Global.belmemex.util.Licensing(form.Licensing.LicenseDataset))
        End If
        form.Licensing.EnterpriseID = LoginDatabase.EnterpriseId
        Dim seats As New SeatManagement(GetField(form, "_pdo"))
        SetField(form, "_seatManagement", seats)
        Dim login As New LoginDialog(Global.ReferenceObjects.CreateReferenceObject(form), seats)
        SetField(form, "_login", login)
        Dim local_pdo As Object = GetField(form, "_pdo").clone()
        SetField(form, "_localPDO", local_pdo)
        login.formInitialize(db.DbcFolder, local_pdo, form.Licensing)
        Return login
    End Function

    Friend Shared Function SignIn(login As LoginDialog, password As String) As Boolean
        CType(GetField(login, "_tboxPassword"), TextBox).Text = password
        login.LogIntoMceGold()
        Return login.isLoginOk AndAlso login.loginStatusIsOk
    End Function

    <Fact>
    Public Sub Login_ListsTheServersOfMcegoldDbc_RefusesAWrongPassword_AndLogsTheAgentIn()
        Dim form = NewMainForm()
        Using db As New LoginDatabase
            Dim servers As List(Of String) = Nothing
            Dim refused, accepted As Boolean
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim login = OpenLoginDialog(form, db)
                    servers = CType(GetField(login, "_cboxServer"), ComboBox).Items.Cast(Of Object).Select(Function(i) i.Text.ToString).ToList()
                    refused = Not SignIn(login, "wrong")
                    accepted = SignIn(login, LoginDatabase.AgentPassword)
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.Equal({"MCEGold (this machine)"}, servers)
            Assert.True(refused, String.Join(" / ", shown))
            Assert.Contains(shown, Function(s) s.Contains("Incorrect user name or password"))
            Assert.True(accepted, String.Join(" / ", shown))
            Assert.Equal(db.AgentUuid.ToString, form.activeSelection.agent.agent_uuid, ignoreCase:=True)
        End Using
    End Sub

    <Fact>
    Public Sub ATesterLoginOnADatabaseWithOnlyAPlaceholderVersionRowTakesItAsOlderAndOffersTheUpdate()
        Dim form = NewMainForm()
        Using db As New LoginDatabase
            ' This machine's local database is the stand-in's database, its Administrator without password (as AnalystGuiTests);
            ' its db_info holds only a placeholder row (version_id 0).
            Dim dbc_file = Path.Combine(db.DbcFolder, "mcegold.dbc")
            Dim dbc = Global.belmemex.util.General.getEncodedXMLFileWithUnknownEncoding(dbc_file)
            Dim connection = dbc.Tables("connectionstring").Rows(0)
            dbc.Tables("localserver").Rows(0)("server") = connection("server").ToString & "," & connection("port").ToString
            Global.belmemex.util.General.WriteUnicodeEncodedXmlFile(dbc.GetXml, dbc_file)
            db.Scalar("update belmemex_agent set password = null; update db_info set version_id = 0")
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim login = OpenLoginDialog(form, db, Global.belmemex.util.AppMode.Tester)
                    form.Licensing.SerialNumber = "4660"
                    Dim modes = CType(GetField(login, "_cboxLoginMode"), ComboBox)
                    modes.SelectedItem = modes.Items.Cast(Of Object).Single(Function(i) CInt(i.Tag) = Global.belmemex.util.AppMode.Tester)
                    login.LogIntoMceGold()
                End Sub, Function(caption, text) DialogResult.No)

            Assert.Equal("Incompatible Database Version", shown.Single().Split("|"c)(0))
            Assert.Contains("The local database you are attempting to connect to is an older version", shown.Single())
        End Using
    End Sub

    <Fact>
    Public Sub AsInstalled_NotInDevelopmentMode_ExpiredSeatsGo_ASecondLoginOfTheSameAgentIsRefused()
        Dim form = NewMainForm()
        Using db As New LoginDatabase
            ' Another agent's seat that expired long ago: the log-in removes it and goes on.
            db.Scalar("insert into agent_info (agent_uuid, instance, logon_mode, gmt_seat_expire) values (newid(), 'stale-session', 1, '2020-01-01 00:00:00')")
            Dim first, second As Boolean
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim login = OpenLoginDialog(form, db)
                    first = SignIn(login, LoginDatabase.AgentPassword)
                    ' The first log-in holds its seat (agent_info): the seat check finds the agent's log-in in use.
                    second = SignIn(login, LoginDatabase.AgentPassword)
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.False(form.DevelopmentMode)
            Assert.True(first, String.Join(" / ", shown))
            Assert.Equal(0, CInt(db.Scalar("select count(*) from agent_info where instance = 'stale-session'")))
            Assert.False(second)
            Assert.Contains(shown, Function(s) s.Contains("This login is already in use"))
        End Using
    End Sub

    <Fact>
    Public Sub StepsAfterLogin_DatabaseChecksRightsAndPreferences_Run()
        Dim form = NewMainForm()
        Using db As New LoginDatabase
            Dim result As Integer
            Dim profiles_after_first_load As Object = Nothing
            Dim date_patterns As List(Of String) = Nothing
            Dim chosen_pattern As String = Nothing
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim login = OpenLoginDialog(form, db)
                    Assert.True(SignIn(login, LoginDatabase.AgentPassword))
                    Dim app_mode = login.AppModeSelected
                    SetField(form, "_appmode", app_mode)
                    Invoke(form, "InitializeLocalPdo", app_mode, GetField(form, "_localPDO"))
                    result = form.RunDatabaseChecksAndUpdates(UIMode.MCEGold)
                    form.InitAgentRights()
                    ' The agent has no profile yet: its default preferences are made and stored.
                    form.ReloadPreferences()
                    profiles_after_first_load = db.Scalar("select count(*) from agent_profile")
                    SetField(form, "_fileSaveLocation", New FileSaveLocation(form.AgentPreferences))
                    ' A preference saved (as the time zone form saves it), then read back from the database.
                    form.AgentPreferences.System(0).isSystemDateTimeFormat = False
                    form.AgentPreferences.System(0).UserDefinedDateFormat = "yyyy-MM-dd"
                    form.SavePreferences()
                    form.ReloadPreferences()
                    ' Options -> Time Zone (the program's method "timezone") lists the date patterns, the agent's chosen.
                    form.executeMethod("timezone", "ui")
                    Dim time_zone_form = form.MdiChildren.OfType(Of TimeZoneForm)().Single()
                    Dim date_formats = CType(GetField(time_zone_form, "_cboUserDateFormat"), ComboBox)
                    date_patterns = date_formats.Items.Cast(Of String)().ToList()
                    chosen_pattern = CStr(date_formats.SelectedItem)
                    time_zone_form.Close()
                End Sub, Function(caption, text) DialogResult.OK)

            ' The program's version and database version come from utility\setup.isn under the program folder: nothing is shown.
            Assert.True(shown.Count = 0, String.Join(" / ", shown))
            Assert.Equal(LoginDatabase.DBVersion, form.activeSelection.DBVersion)
            Assert.Equal(0, result)
            Assert.Equal(LoginDatabase.DBVersion, form.activeSelection.CurrentDBVersion)
            Assert.Equal(db.AgentUuid.ToString, form.activeSelection.agent.agent_uuid, ignoreCase:=True)
            Assert.Equal(1, CInt(profiles_after_first_load))
            Assert.Equal({"yyyy-MM-dd"}, form.DateTimeFormat.DatePattern)
            Assert.False(form.DateTimeFormat.UseLocal)
            Assert.Contains("dd/MM/yyyy", date_patterns)
            Assert.Equal("yyyy-MM-dd", chosen_pattern)
        End Using
    End Sub

    <Fact>
    Public Sub OnADatabaseNewdbMade_TheAdministratorLogsInWithTheDefaultPassword_AndSetsHisOwnInEditAccount()
        Dim form = NewMainForm()
        Using db As New LoginDatabase(as_newdb_left_it:=True)
            Dim default_again, with_own As Boolean
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim login = OpenLoginDialog(form, db)
                    Assert.True(SignIn(login, "12345"), "no log-in with the default password")
                    ' Accounts > Account Navigator, the Administrator's account, its link Edit Account, there the password's link.
                    form.ConstructUIMenus()
                    form.Menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "Accounts").MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "Account Navigator").PerformClick()
                    Dim navigator = form.MdiChildren.Single(Function(f) f.GetType().Name = "frmListManager")
                    Dim tree = CType(navigator.Controls.Find("TreeViewManager", True).Single(), TreeView)
                    tree.SelectedNode = tree.Nodes(0).Nodes(0).Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "Administrator")
                    tree.SelectedNode = tree.SelectedNode.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "Administrator, Administrator")
                    ' A link is clicked as its user clicks it (its Click handlers).
                    Dim click = GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic)
                    click.Invoke(navigator.Controls.Find("PanelRight_BottomLinks", True).Single().Controls.Cast(Of Control)().Single(Function(l) l.Text = "Edit Account"), {EventArgs.Empty})
                    Dim edit = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.GetType().Name = "formEditBelmeMexAgent")
                    click.Invoke(edit.Controls.Find("LinklabelPassword", True).Single(), {EventArgs.Empty})
                    ' The account's own change saved with it (its OK) keeps the new password.
                    edit.Controls.Find("txtBoxFirstName", True).Single().Text = "Ada"
                    CType(edit.Controls.Find("btnOK", True).Single(), Button).PerformClick()
                    ' Its seat released, as the program's closing releases it, the Administrator logs in again.
                    CType(GetField(form, "_seatManagement"), SeatManagement).ReleaseSeat(form.activeSelection.agent.agent_org_site, form.activeSelection.agent.agent_uuid, form.activeSelection.sessionID)
                    default_again = SignIn(login, "12345")
                    with_own = SignIn(login, "Own-Pass7")
                End Sub, Function(caption, text) DialogResult.OK,
                Sub(window)
                    If window.GetType().Name <> "frmSetPassword" Then Return
                    window.Controls.Find("txtNewPassWord", True).Single().Text = "Own-Pass7"
                    window.Controls.Find("txtConfPassword", True).Single().Text = "Own-Pass7"
                    CType(window.Controls.Find("ButtonOK", True).Single(), Button).PerformClick()
                End Sub)

            Assert.False(default_again)
            Assert.Equal({"Login - Site Login Information Missing|Login Failed! Incorrect user name or password." & Environment.NewLine & "Please try again."}, shown)
            Assert.True(with_own)
        End Using
    End Sub

End Class
