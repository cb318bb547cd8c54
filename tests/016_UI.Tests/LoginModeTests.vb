Imports UI.belmemex.ui.login

Public Class LoginModeTests

    <Fact>
    Public Sub EachLoginMode_HasItsStrategy()
        Dim factory As New AppModeLoginFactory
        ' The strategy type expected for each mode; the loop checks both the type GetMode returns
        ' and the mode the strategy reports about itself.
        Dim expected As New Dictionary(Of Global.belmemex.util.AppMode, Type) From {
            {Global.belmemex.util.AppMode.StandAlone, GetType(StandAloneModeLogin)},
            {Global.belmemex.util.AppMode.FieldTesterLocal, GetType(FieldTesterLocalModeLogin)},
            {Global.belmemex.util.AppMode.FieldTesterNetwork, GetType(FieldTesterNetworkModeLogin)},
            {Global.belmemex.util.AppMode.NetworkDesktop, GetType(NetworkDesktopModeLogin)},
            {Global.belmemex.util.AppMode.StationaryTester, GetType(StationaryTesterModeLogin)}}
        For Each pair In expected
            Dim strategy As IAppModeLogin = factory.GetMode(pair.Key)
            Assert.IsType(pair.Value, strategy)
            Assert.Equal(pair.Key, strategy.AppMode)
        Next
        ' With the count fixed at five, a mode added to the factory without an entry here fails
        ' the test.
        Assert.Equal(5, factory.Modes.Count)
        ' AccountManager has no strategy; Assert.Throws(Of Exception) passes only when GetMode
        ' throws exactly Exception, not a subclass of it.
        Assert.Throws(Of Exception)(Function() factory.GetMode(Global.belmemex.util.AppMode.AccountManager))
    End Sub

    <Fact>
    Public Sub AfterAStandAloneLogin_ChoosingNetworkDesktop_ListsTheServersAndLogsIn()
        Dim form = NewMainForm()
        Using db As New LoginDatabase
            ' The Stand Alone log-in left its mode (1) in mcegold.dbc.
            Dim dbc_file = Path.Combine(db.DbcFolder, "mcegold.dbc")
            Dim dbc = Global.belmemex.util.General.getEncodedXMLFileWithUnknownEncoding(dbc_file)
            dbc.Tables("application").Rows(0)("mode") = CInt(Global.belmemex.util.AppMode.StandAlone)
            Global.belmemex.util.General.WriteUnicodeEncodedXmlFile(dbc.GetXml, dbc_file)
            Dim servers As ComboBox = Nothing
            Dim logged_in As Boolean
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    ' The licence allows StandAlone and also NetworkDesktop, so the mode list
                    ' holds a Network Desktop item to choose.
                    Dim login = LoginTests.OpenLoginDialog(form, db, Global.belmemex.util.AppMode.StandAlone, Global.belmemex.util.AppMode.NetworkDesktop)
                    Dim modes = CType(GetField(login, "_cboxLoginMode"), ComboBox)
                    ' Single fails unless exactly one item is tagged NetworkDesktop, so choosing
                    ' it also checks that the mode list was built from the licence.
                    modes.SelectedItem = modes.Items.Cast(Of Object).Single(Function(i) CInt(i.Tag) = Global.belmemex.util.AppMode.NetworkDesktop)
                    servers = CType(GetField(login, "_cboxServer"), ComboBox)
                    CType(GetField(login, "_tboxPassword"), TextBox).Text = LoginDatabase.AgentPassword
                    login.LogIntoMceGold()
                    logged_in = login.isLoginOk AndAlso login.loginStatusIsOk AndAlso login.AppModeSelected = Global.belmemex.util.AppMode.NetworkDesktop
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.Equal({"MCEGold (this machine)"}, servers.Items.Cast(Of Object).Select(Function(i) i.Text.ToString))
            Assert.Equal(0, servers.SelectedIndex)
            Assert.True(logged_in, String.Join(" / ", shown))
        End Using
    End Sub

    <Fact>
    Public Sub FieldTesterNetwork_DataSyncConnectionToTheLocalDatabase_ReportsSuccess()
        Dim form = NewMainForm()
        Using db As New LoginDatabase
            ' Written before the dialog opens, because formInitialize reads the dbc from the
            ' test's folder.
            LocalServerOnTheStandIn(db)
            Dim set_up As Boolean
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim login = LoginTests.OpenLoginDialog(form, db, Global.belmemex.util.AppMode.FieldTesterNetwork)
                    ' The result is checked after Run, and the texts of any messages shown become
                    ' the failure message.
                    set_up = login.SetupDataSyncConnection()
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.True(set_up, String.Join(" / ", shown))
        End Using
    End Sub

    <Fact>
    Public Sub FieldTesterLocal_AssetCheck_LeavesNoConnectionOpen()
        Dim form = NewMainForm()
        Using db As New LoginDatabase
            LocalServerOnTheStandIn(db)
            Dim has_assets As New List(Of Boolean)
            Dim opened As Integer
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim login = LoginTests.OpenLoginDialog(form, db, Global.belmemex.util.AppMode.FieldTesterLocal)
                    ' The dialog's connection to the local database, built from the localserver
                    ' entry; its SQL login string is reused for the test's own count.
                    Dim token As Global.belmemex.util.ConnectionToken = GetField(login, "_localConnection")
                    ' The server's sessions (sp_who), counted on a connection of the test's own, before and after three checks.
                    Using c As New SqlClient.SqlConnection(token.GetSqlAuthenticationConnectionString() & ";Pooling=false"), who As New SqlClient.SqlCommand("EXEC sp_who", c)
                        c.Open()
                        ' The baseline includes the test's own session and any others, so the
                        ' difference counts only the sessions the three checks leave open.
                        Dim before = Sessions(who)
                        For i = 1 To 3
                            has_assets.Add(login.DoesLocalDatabaseHaveAssets())
                        Next
                        opened = Sessions(who) - before
                    End Using
                End Sub, Function(caption, text) DialogResult.OK)

            ' The new database has no assets, so each of the three checks returns False.
            Assert.Equal({False, False, False}, has_assets)
            ' One pooled connection at most, taken again by each check.
            Assert.True(opened <= 1, opened & " sessions left open / " & String.Join(" / ", shown))
        End Using
    End Sub

    ''' <summary>The tester's local database (localserver of the test's mcegold.dbc): on this machine, the stand-in (as the test's network server).</summary>
    Private Shared Sub LocalServerOnTheStandIn(db As LoginDatabase)
        Dim dbc_file = Path.Combine(db.DbcFolder, "mcegold.dbc")
        Dim dbc = Global.belmemex.util.General.getEncodedXMLFileWithUnknownEncoding(dbc_file)
        dbc.Tables("localserver").Rows(0)("server") = "127.0.0.1," & dbc.Tables("connectionstring").Rows(0)("port").ToString
        Global.belmemex.util.General.WriteUnicodeEncodedXmlFile(dbc.GetXml, dbc_file)
    End Sub

    Private Shared Function Sessions(who As SqlClient.SqlCommand) As Integer
        ' sp_who returns one row per server session, so the number of rows is the session count.
        Using rows = who.ExecuteReader()
            Dim count = 0
            While rows.Read()
                count += 1
            End While
            Return count
        End Using
    End Function

End Class
