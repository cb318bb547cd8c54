Imports System.Data.SqlClient
Imports SqlServerStandIn

''' <summary>
''' The stand-alone database updater (files\DBUpdate.exe): a database on the SQL Server stand-in brought
''' from an older version to the program's (setup.isn beside it) through clsDBUpdate and SQLSMO_Interface.
''' </summary>
Public Class DBUpdateTests
    Implements IClassFixture(Of StandInFixture)

    ''' <summary>The installed program folder, in one place.</summary>
    Private Shared ReadOnly ProgramFolder As String =
        Path.GetFullPath(Path.Combine(Path.GetDirectoryName(New Uri(GetType(DBUpdateTests).Assembly.CodeBase).LocalPath), "..", "..", "..", "install", "Utility", "files"))

    Private ReadOnly _server As StandInFixture

    Public Sub New(ByVal server As StandInFixture)
        _server = server
    End Sub

    ''' <summary>A database with the schema whose db_info row (1039) holds db_version and a licence document.</summary>
    Private Function NewDatabase(ByVal db_version As String) As String
        Dim name = "standalone" & Guid.NewGuid.ToString("N").Substring(0, 8)
        _server.CreateDatabaseWithSchema(name)
        Dim document As Byte() = Nothing
        General.WriteEncodedXMLFile("<db_info><seats><licensed>1</licensed></seats></db_info>", document)
        Using c As New SqlConnection(_server.ConnectionString(name)), insert As New SqlCommand("update db_info set version_id = 1039, db_version = @v, data_value = @d", c)
            c.Open()
            insert.Parameters.AddWithValue("@v", db_version)
            insert.Parameters.Add("@d", SqlDbType.Image).Value = document
            insert.ExecuteNonQuery()
        End Using
        Return name
    End Function

    Private Function Scalar(ByVal database As String, ByVal sql As String) As Object
        Using c As New SqlConnection(_server.ConnectionString(database)), command As New SqlCommand(sql, c)
            c.Open()
            Return command.ExecuteScalar()
        End Using
    End Function

    ''' <summary>A copy of the installed program whose delta list brings a 1039 database to setup.isn's 1040.0.0.</summary>
    Private Shared Function ProgramCopy() As String
        Dim folder = Path.Combine(Path.GetTempPath(), "DBUpdate.Tests." & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(folder)
        For Each file_path In Directory.GetFiles(ProgramFolder)
            File.Copy(file_path, Path.Combine(folder, Path.GetFileName(file_path)))
        Next
        File.WriteAllText(Path.Combine(folder, clsDBUpdate.DELTA_FILE),
            "<dbupdate>" &
            "<delta version='1040.000.000' kind='structure'>alter table manufacturer add note nvarchar(50) NULL</delta>" &
            "<delta version='1040.000.000' kind='update'>insert into manufacturer (lc_manu_id, manuf_trade_name, note) values (1, 'first', @site_code)</delta>" &
            "</dbupdate>")
        Return folder
    End Function

    ''' <summary>Runs DBUpdate.exe of the folder with -auto_run -auto_close on the database, until it ends by itself.</summary>
    Private Sub AutoRun(ByVal folder As String, ByVal database As String, ByVal more_arguments As String)
        Dim arguments = """" & Path.Combine(folder, "DBUpdate.exe") & """ -auto_run -auto_close " & more_arguments & " -sql_connection=sa:" & StandInFixture.Password & ":127.0.0.1," & _server.Port & ":" & database
        Using program = Process.Start(New ProcessStartInfo("mono", arguments) With {.UseShellExecute = False})
            Dim ended = program.WaitForExit(120000)
            If Not ended Then program.Kill()
            Assert.True(ended, "DBUpdate.exe did not end by itself")
            Assert.Equal(0, program.ExitCode)
        End Using
    End Sub

    <Fact>
    Public Sub TheShippedDeltaListBringsADatabaseOfThePreviousVersionToTheSchemasVersion()
        Dim database = NewDatabase("1039.0.0")
        AutoRun(ProgramFolder, database, "")
        Assert.Equal("1040.0.0", Scalar(database, "select db_version from db_info where version_id = 1039"))
        Dim text As String = ""
        Assert.True(General.getEncodedXMLFile(CType(Scalar(database, "select data_value from db_info where version_id = 1039"), Byte()), text))
        Assert.Contains("<user_right_def>", text)
    End Sub

    <Fact>
    Public Sub AutoRunWithSqlConnection_BringsAnOlderDatabaseToTheProgramsVersion()
        Dim database = NewDatabase("1039.-1.-1")
        Dim folder = ProgramCopy()
        AutoRun(folder, database, "-specific_site=S1")

        Assert.Equal("1040.0.0", Scalar(database, "select db_version from db_info where version_id = 1039"))
        Assert.Equal("S1", Scalar(database, "select note from manufacturer where lc_manu_id = 1"))
        ' The licence document keeps what it held and gains the program's rights list.
        Dim text As String = ""
        Assert.True(General.getEncodedXMLFile(CType(Scalar(database, "select data_value from db_info where version_id = 1039"), Byte()), text))
        Dim document As New DataSet
        document.ReadXml(New StringReader(text))
        Assert.Equal("1", document.Tables("seats").Rows(0)("licensed"))
        Assert.True(document.Tables("user_right_def").Rows.Count > 0)
        Directory.Delete(folder, True)
    End Sub

    ''' <summary>Runs the Update button's sequence on the form, its fields filled as a user fills them, answering every box Yes/OK.</summary>
    Private Function RunUpdate(ByVal server As String, ByVal database As String, ByVal target_version As String) As List(Of String)
        Return MessageBoxAnswerer.Run(
            Sub()
                Using form As New Stand_Alone_DB_Update_Form
                    form.Run(server, database, StandInFixture.Password, target_version)
                End Using
            End Sub,
            Function(caption, text) If(text.Contains("Do you wish"), DialogResult.Yes, DialogResult.OK))
    End Function

    <Fact>
    Public Sub ANewerDatabaseIsRefusedAndLeftAsItIs()
        Dim database = NewDatabase("1041.0.0")
        Dim shown = RunUpdate("127.0.0.1," & _server.Port, database, "1040.0.0")
        Assert.Contains("Status|Database is newer than this update version allows. Please contact Tech Support.", shown)
        ' The log-in's rights (db_owner, the database's CONNECT grant) pass the check before it.
        Assert.DoesNotContain(shown, Function(s) s.StartsWith("Insufficient Rights|"))
        Assert.Equal("1041.0.0", Scalar(database, "select db_version from db_info where version_id = 1039"))
    End Sub

    <Fact>
    Public Sub AnUnreachableServerIsReported()
        Dim shown = RunUpdate("127.0.0.1,1", "nowhere", "1040.0.0")
        Assert.Contains(shown, Function(s) s.StartsWith("Connection Status|"))
    End Sub

End Class

''' <summary>The program's FormUpdate, loaded from the installed DBUpdate.exe, driven through its own fields and Update sequence.</summary>
Friend Class Stand_Alone_DB_Update_Form
    Implements IDisposable

    Private ReadOnly _form As Form

    Public Sub New()
        Dim program = Assembly.LoadFrom(Path.Combine(Path.GetDirectoryName(New Uri(GetType(DBUpdateTests).Assembly.CodeBase).LocalPath), "..", "..", "..", "install", "Utility", "files", "DBUpdate.exe"))
        _form = CType(Activator.CreateInstance(program.GetType("Stand_Alone_DB_Update.FormUpdate")), Form)
    End Sub

    Public Sub Run(ByVal server As String, ByVal database As String, ByVal password As String, ByVal target_version As String)
        _form.Controls.Find("serverTB", True)(0).Text = server
        _form.Controls.Find("databaseTB", True)(0).Text = database
        _form.Controls.Find("logInTB", True)(0).Text = "sa"
        _form.Controls.Find("passwordTB", True)(0).Text = password
        ' The version setup.isn would give (the test host's folder holds none).
        _form.GetType.GetField("_activeDBVersion", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(_form, target_version)
        _form.Show()
        _form.GetType.GetMethod("runUpdateSequence", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(_form, New Object() {True})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _form.Dispose()
    End Sub
End Class
