' Drives the configuration tool's server connection page by reflection, against a database that
' each test makes on the fixture's server. ConnectionFolder makes a throwaway UI\Req folder
' holding a copy of the installed registry file. Each test then puts a connection file there,
' either the shipped one or one it writes. Click loads Utility.exe, hands the page a FormMain that
' holds the file's path, fills the boxes, invokes the chosen private handler and collects the
' message boxes, each answered OK. The tests then read the connection file back to check what was
' saved or left alone, and finally delete the temporary folder.
Imports System.Data.SqlClient
Imports SqlServerStandIn

''' <summary>
''' The configuration tool's server connection page (FormFTDatabase, shown in its main window FormMain for a network
''' licence): the server, database and SQL log-in the user types are tested against the server (the SQL Server
''' stand-in) and saved in the connection file UI\Req\mcegold.dbc.
''' </summary>
Public Class ConnectionPageTests
    Implements IClassFixture(Of StandInFixture)

    ''' <summary>
    ''' Goes up three folders from the test assembly's folder into install\Utility. CodeBase is a
    ''' file URL, so Uri turns it into a local path before Path uses it.
    ''' </summary>
    Private Shared ReadOnly ProgramFolder As String =
        Path.GetFullPath(Path.Combine(Path.GetDirectoryName(New Uri(GetType(ConnectionPageTests).Assembly.CodeBase).LocalPath), "..", "..", "..", "install", "Utility"))

    ''' <summary>
    ''' xUnit creates one StandInFixture for the whole class and passes it to each test's
    ''' constructor, so every test shares one server and tells its work apart by database name.
    ''' </summary>
    Private ReadOnly _server As StandInFixture

    Public Sub New(ByVal server As StandInFixture)
        _server = server
    End Sub

    ''' <summary>An installation's UI\Req folder in a folder the test made: the main program's registry file, beside which the connection file lies.</summary>
    Private Shared Function ConnectionFolder() As String
        ' A Guid-named root with UI\Req beneath it; the tests' two GetDirectoryName calls climb
        ' from UI\Req back to this root to delete it.
        Dim folder = Path.Combine(Path.GetTempPath(), "utility-dbc-" & Guid.NewGuid.ToString("N"), "UI", "Req")
        Directory.CreateDirectory(folder)
        ' install\UI\Req sits beside install\Utility, so ".." from ProgramFolder reaches the
        ' installed registry file.
        File.Copy(Path.Combine(ProgramFolder, "..", "UI", "Req", "mcegold.reg"), Path.Combine(folder, "mcegold.reg"))
        Return folder
    End Function

    ''' <summary>Opens the page on the connection file as the network desktop's start page does (mode 4), types the server, database and SQL log-in, clicks the button; gives the boxes shown.</summary>
    Private Shared Function Click(ByVal dbc As String, ByVal server As String, ByVal database As String, ByVal password As String, ByVal handler As String) As List(Of String)
        Return MessageBoxAnswerer.Run(
            Sub()
                Dim program = Assembly.LoadFrom(Path.Combine(ProgramFolder, "Utility.exe"))
                Using main As Form = CType(Activator.CreateInstance(program.GetType("Utility.FormMain")), Form),
                      page As Form = CType(Activator.CreateInstance(program.GetType("Utility.FormFTDatabase")), Form)
                    ' The page finds the connection file through the main window's dbcFullPath, so
                    ' it is set before formInitialize reads it.
                    CObj(main).dbcFullPath = dbc
                    page.GetType.GetField("MainForm").SetValue(page, main)
                    page.GetType.GetField("MyParent").SetValue(page, main)
                    ' The same path goes in as formInitialize's third argument; the page loads the
                    ' file's values into its boxes here, before any typing.
                    CObj(page).formInitialize(Nothing, Nothing, dbc, "", CType(4, belmemex.util.AppMode))
                    page.Show()
                    page.Controls.Find("serverTB", True)(0).Text = server
                    page.Controls.Find("databaseTB", True)(0).Text = database
                    ' The log-in is always sa; only the password varies between callers.
                    page.Controls.Find("logInTB", True)(0).Text = "sa"
                    page.Controls.Find("passwordTB", True)(0).Text = password
                    ' Choosing the SQL log-in button makes the page use the log-in and password
                    ' boxes rather than another sign-in.
                    CType(page.Controls.Find("secSqlRB", True)(0), RadioButton).Checked = True
                    ' The handler name comes from the caller: submit_Click saves the connection,
                    ' rightsTestBtn_Click only checks the account's rights.
                    page.GetType.GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(page, New Object() {page, EventArgs.Empty})
                End Using
            End Sub,
            Function(caption, text) DialogResult.OK)
    End Function

    <Fact>
    Public Sub SubmitSavesTheTestedConnectionInTheConnectionFile()
        ' Eight hex digits of a new Guid keep each test's database apart on the shared server.
        Dim database = "utilityconn" & Guid.NewGuid.ToString("N").Substring(0, 8)
        _server.CreateDatabaseWithSchema(database)
        ' The server's licence document in its db_info row (SQL log-in, authentication mode 0).
        Dim document As Byte() = Nothing
        ' WriteEncodedXMLFile fills document with the encoded form of this XML, which the update
        ' below stores as the licence document.
        belmemex.util.General.WriteEncodedXMLFile("<db_info><login_method><authentication_mode>0</authentication_mode></login_method></db_info>", document)
        ' The update has no where clause, so every db_info row gets the document.
        Using c As New SqlConnection(_server.ConnectionString(database)), insert As New SqlCommand("update db_info set data_value = @d", c)
            c.Open()
            insert.Parameters.Add("@d", SqlDbType.Image).Value = document
            insert.ExecuteNonQuery()
        End Using
        Dim folder = ConnectionFolder()
        Dim dbc = Path.Combine(folder, "mcegold.dbc")
        ' The connection file as shipped.
        File.Copy(Path.Combine(ProgramFolder, "..", "UI", "Req", "mcegold.dbc"), dbc)

        Dim shown = Click(dbc, "127.0.0.1," & _server.Port, database, StandInFixture.Password, "submit_Click")
        Assert.DoesNotContain(shown, Function(box) box.StartsWith("Invalid database connection information."))
        Dim saved As DataSet = belmemex.util.General.getEncodedXMLFileWithUnknownEncoding(dbc)
        Dim row = saved.Tables("connectionstring").Rows(0)
        ' Assert.True with a message puts every box shown into the failure text, which
        ' Assert.Equal would not.
        Assert.True("127.0.0.1," & _server.Port = CStr(row("server")), "boxes: " & String.Join(" / ", shown))
        Assert.Equal(database, row("database"))
        ' isSQL "1" is how the saved file records that a SQL log-in was chosen.
        Assert.Equal("1", CStr(row("isSQL")))
        ' Two GetDirectoryName calls go from UI\Req to the Guid-named root, removing everything
        ' the test made.
        Directory.Delete(Path.GetDirectoryName(Path.GetDirectoryName(folder)), True)
    End Sub

    <Fact>
    Public Sub SubmitOnADatabaseWithoutALoginMethodSavesTheConnectionWithAuthenticationModeZero()
        ' A database as the schema makes it: its db_info row holds no data_value, so no login method.
        Dim database = "utilitynodoc" & Guid.NewGuid.ToString("N").Substring(0, 8)
        _server.CreateDatabaseWithSchema(database)
        Dim folder = ConnectionFolder()
        Dim dbc = Path.Combine(folder, "mcegold.dbc")
        File.Copy(Path.Combine(ProgramFolder, "..", "UI", "Req", "mcegold.dbc"), dbc)

        ' This database never gets a licence document, so the page has no login method to read
        ' from it.
        Dim shown = Click(dbc, "127.0.0.1," & _server.Port, database, StandInFixture.Password, "submit_Click")
        ' Failed before: 'File could not be updated' and the file kept the shipped server.
        Assert.Contains("MCEGold|Database connection updated", shown)
        Dim row = belmemex.util.General.getEncodedXMLFileWithUnknownEncoding(dbc).Tables("connectionstring").Rows(0)
        Assert.Equal("127.0.0.1," & _server.Port, CStr(row("server")))
        ' With no login method in the database, the saved file still gets an authenticationmode of
        ' "0".
        Assert.Equal("0", CStr(row("authenticationmode")))
        Directory.Delete(Path.GetDirectoryName(Path.GetDirectoryName(folder)), True)
    End Sub

    <Fact>
    Public Sub AnUnreachableServerIsReportedAndNotSaved()
        Dim folder = ConnectionFolder()
        Dim dbc = Path.Combine(folder, "mcegold.dbc")
        ' A hand-written connection file with a known server, so the test can tell whether the
        ' failed submit overwrote it.
        belmemex.util.General.WriteUnicodeEncodedXmlFile("<connection><connectionstring><alias>MCEGold</alias><databasetype>SQL</databasetype><server>old-server</server><database>old</database><userid>sa</userid><password>x</password><isSQL>1</isSQL><usePort>0</usePort><port>1433</port></connectionstring></connection>", dbc)
        ' Port 1 on the local machine is expected to refuse the connection, so the page's test of
        ' the typed values fails.
        Dim shown = Click(dbc, "127.0.0.1,1", "nowhere", "x", "submit_Click")
        Assert.Contains(shown, Function(s) s.StartsWith("Connection failed|"))
        ' The server still reads old-server, so the failed test left the file unwritten.
        Assert.Equal("old-server", CStr(belmemex.util.General.getEncodedXMLFileWithUnknownEncoding(dbc).Tables("connectionstring").Rows(0)("server")))
        Directory.Delete(Path.GetDirectoryName(Path.GetDirectoryName(folder)), True)
    End Sub

    <Fact>
    Public Sub AConnectionFileWithoutIsSqlIsShownAsASqlLogIn()
        Dim folder = ConnectionFolder()
        Dim dbc = Path.Combine(folder, "mcegold.dbc")
        ' This file has no isSQL, usePort or port elements.
        belmemex.util.General.WriteUnicodeEncodedXmlFile("<connection><connectionstring><alias>MCEGold</alias><databasetype>SQL</databasetype><server>plant-server</server><database>plant</database><userid>sa</userid><password>x</password></connectionstring></connection>", dbc)
        Dim server = "", sql_login = False
        Dim shown = MessageBoxAnswerer.Run(
            Sub()
                Dim program = Assembly.LoadFrom(Path.Combine(ProgramFolder, "Utility.exe"))
                Using main As Form = CType(Activator.CreateInstance(program.GetType("Utility.FormMain")), Form),
                      page As Form = CType(Activator.CreateInstance(program.GetType("Utility.FormFTDatabase")), Form)
                    CObj(main).dbcFullPath = dbc
                    page.GetType.GetField("MainForm").SetValue(page, main)
                    page.GetType.GetField("MyParent").SetValue(page, main)
                    ' Only formInitialize runs, without Show; the assertions check what it loaded
                    ' from the file into the boxes.
                    CObj(page).formInitialize(Nothing, Nothing, dbc, "", CType(4, belmemex.util.AppMode))
                    server = page.Controls.Find("serverTB", True)(0).Text
                    sql_login = CType(page.Controls.Find("secSqlRB", True)(0), RadioButton).Checked
                End Using
            End Sub,
            Function(caption, text) DialogResult.OK)
        Assert.DoesNotContain(shown, Function(box) box.StartsWith("Invalid database connection information."))
        Assert.Equal("plant-server", server)
        ' A file without isSQL is still expected to select the SQL log-in button.
        Assert.True(sql_login)
        Directory.Delete(Path.GetDirectoryName(Path.GetDirectoryName(folder)), True)
    End Sub

    <Fact>
    Public Sub TestRightsFindsTheSqlLoginsRightsSufficient()
        Dim database = "utilityrights" & Guid.NewGuid.ToString("N").Substring(0, 8)
        _server.CreateDatabaseWithSchema(database)
        Dim folder = ConnectionFolder()
        Dim dbc = Path.Combine(folder, "mcegold.dbc")
        File.Copy(Path.Combine(ProgramFolder, "..", "UI", "Req", "mcegold.dbc"), dbc)
        ' The rights check runs with the fixture's sa log-in on a fresh schema and is expected to
        ' report sufficient rights.
        Dim shown = Click(dbc, "127.0.0.1," & _server.Port, database, StandInFixture.Password, "rightsTestBtn_Click")
        Assert.Contains("Sufficient account rights|This account has the necessary rights required for MCEGold to run properly.", shown)
        Directory.Delete(Path.GetDirectoryName(Path.GetDirectoryName(folder)), True)
    End Sub

End Class
