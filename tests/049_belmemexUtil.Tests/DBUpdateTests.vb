' Runs clsDBUpdate against fresh databases on the shared server fixture: each test makes its own
' database at a given version and a Req folder of delta scripts, calls the checks in the order
' their callers use, and reads the results back with plain SqlClient queries. The first test
' raises a database through structure, rights, integration info, references and the version stamp.
' The second shows a failing script stopping at the last version that applied, and a database
' newer than the target being refused. Versions are three dotted parts; the stored text may hold
' -1 parts, and a version reached by the reference step is written without leading zeros.
Imports System.Data.SqlClient
Imports SqlServerStandIn

''' <summary>
''' The database check and delta update (clsDBUpdate) in the order its callers run it (016 MainForm
''' RunDatabaseChecksAndUpdates, 001, 011): structure, rights, integration info, references, version.
''' </summary>
Public Class DBUpdateTests
    Implements IClassFixture(Of StandInFixture)

    ''' <summary>
    ''' The fixture is shared by the class's tests, so each test works in its own database.
    ''' </summary>
    Private ReadOnly _server As StandInFixture

    Public Sub New(ByVal server As StandInFixture)
        _server = server
    End Sub

    Private Function NewDatabase(ByVal db_version As String) As ConnectionToken
        ' An eight-character random suffix keeps the tests' databases apart on the shared server.
        Dim name = "dbupdate" & Guid.NewGuid.ToString("N").Substring(0, 8)
        _server.CreateDatabaseWithSchema(name)
        Dim document As Byte() = Nothing
        ' data_value holds an encoded licence document; its seats value of 1 is checked later to
        ' confirm the update keeps it.
        General.WriteEncodedXMLFile("<db_info><seats><licensed>1</licensed></seats></db_info>", document)
        Using c As New SqlConnection(_server.ConnectionString(name)), insert As New SqlCommand("update db_info set version_id = 1038, db_version = @v, data_value = @d", c)
            c.Open()
            insert.Parameters.AddWithValue("@v", db_version)
            ' The encoded document goes in as a byte array, hence the Image parameter type.
            insert.Parameters.Add("@d", SqlDbType.Image).Value = document
            insert.ExecuteNonQuery()
        End Using
        ' SQL authentication as sa on the fixture's port, with the dynamic-port flag off so the
        ' port is used.
        Return New ConnectionToken(ConnectionToken.connectionType.SQL_Authentication, "sa", StandInFixture.Password, "127.0.0.1", name,
                                   False, CStr(_server.Port), "", ConnectionToken.security_mode.None, Nothing, Nothing, 0, 15)
    End Function

    Private Function Scalar(ByVal token As ConnectionToken, ByVal sql As String) As Object
        Using c As New SqlConnection(_server.ConnectionString(token.Database)), command As New SqlCommand(sql, c)
            c.Open()
            Return command.ExecuteScalar()
        End Using
    End Function

    ''' <summary>A Req folder with the given deltas, the program's rights definitions beside them.</summary>
    Private Shared Function ReqFolder(ByVal deltas As String) As String
        ' A new folder on each call keeps one test's deltas away from another's.
        Dim folder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "dbupdate-req-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(folder)
        File.WriteAllText(Path.Combine(folder, clsDBUpdate.DELTA_FILE), "<dbupdate>" & deltas & "</dbupdate>")
        ' The rights definition file is copied from the UI project's Req folder, three levels
        ' above the test output folder.
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "016_UI", "Req", clsDBUpdate.RIGHTS_DEF_FILE), Path.Combine(folder, clsDBUpdate.RIGHTS_DEF_FILE))
        Return folder
    End Function

    ''' <summary>
    ''' A minimal db_info table with only db_version, enough for the checks that read and update it.
    ''' </summary>
    Private Shared Function DBInfo(ByVal db_version As String) As DataSet
        Dim ds As New DataSet
        ds.Tables.Add("db_info").Columns.Add("db_version")
        ds.Tables(0).Rows.Add(db_version)
        Return ds
    End Function

    <Fact>
    Public Sub DeltasBringTheDatabaseToTheTargetVersion()
        Dim token = NewDatabase("1037.-1.-1")
        ' Deltas are listed out of version order, and a "GO" line splits one delta into separate
        ' batches.
        Dim req = ReqFolder(
            "<delta version='1038.000.000' kind='structure'>alter table manufacturer add note nvarchar(50) NULL</delta>" &
            "<delta version='1038.001.001' kind='insert'>insert into manufacturer (lc_manu_id, manuf_trade_name, note) values (2, 'second', @site_code)</delta>" &
            "<delta version='1038.001.000' kind='update'>insert into manufacturer (lc_manu_id, manuf_trade_name) values (1, 'first')" & vbLf & "GO" & vbLf & "update manufacturer set note = 'u' where lc_manu_id = 1</delta>")
        ' As the Analyst start runs it: the database is backed up before its first script.
        Dim update As New clsDBUpdate(Nothing, 1, req, token)
        ' The lookup matches a delta's version text; 1038.002.000 has no delta in this folder.
        Assert.True(update.doesUpdateVersionExistInScripts("1038.001.001"))
        Assert.False(update.doesUpdateVersionExistInScripts("1038.002.000"))

        Dim info = DBInfo("1037.-1.-1")
        Dim structure_changed, references_to_check As Boolean
        ' 0 means success; only the structure delta applies here, moving the version to 1038.-1.-1
        ' and raising references_to_check for the reference step.
        Assert.Equal(0, update.checkDBStructure(info, AppMode.Analyst, "1038.001.001", structure_changed, references_to_check, Nothing, Nothing, Nothing, Nothing))
        Assert.True(structure_changed)
        Assert.True(references_to_check)
        Dim current = CStr(info.Tables(0).Rows(0)("db_version"))
        Assert.Equal("1038.-1.-1", current)
        ' The backup lies beside the database's data file (sys.master_files names it).
        Assert.True(Path.IsPathRooted(update.BackupFile) AndAlso File.Exists(update.BackupFile), update.BackupFile)

        ' A second call returns False because nothing is left to add; the integration-info pair
        ' below behaves the same way.
        Assert.True(update.checkUserRightsDef(info, False))
        Assert.False(update.checkUserRightsDef(info, False))
        Assert.True(update.appendDBInfoIntegrationInfo())
        Assert.False(update.appendDBInfoIntegrationInfo())

        ' Runs the insert and update deltas up to the target, with "S1" passed for @site_code, and
        ' updates current by reference.
        Assert.True(update.checkReferencesUpdateRoutine(current, "1038.001.001", references_to_check, Nothing, Nothing, True, "S1", Nothing, Nothing))
        ' The version reached is in the program's form (setup.isn's "1038.1.1"), which the main window compares as text.
        Assert.Equal("1038.1.1", current)
        Assert.True(update.setDBInfoDBVersion(current))
        Assert.Equal("1038.1.1", Scalar(token, "select db_version from db_info where version_id = 1038"))
        Assert.Equal("u", Scalar(token, "select note from manufacturer where lc_manu_id = 1"))
        Assert.Equal("S1", Scalar(token, "select note from manufacturer where lc_manu_id = 2"))

        ' The licence document keeps what it held and gains the rights list and no integration accounts.
        Dim text As String = ""
        Assert.True(General.getEncodedXMLFile(CType(Scalar(token, "select data_value from db_info where version_id = 1038"), Byte()), text))
        Dim document As New DataSet
        document.ReadXml(New StringReader(text))
        Assert.Equal("1", document.Tables("seats").Rows(0)("licensed"))
        Assert.Equal("0", document.Tables("integration_info").Rows(0)("alotted_accounts"))
        ' The rights list holds the ids of the copied definition file, in its order.
        Assert.Equal({"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "20", "21"}, document.Tables("user_right_def").Rows.Cast(Of DataRow).Select(Function(r) r("right_id").ToString).ToArray)
    End Sub

    <Fact>
    Public Sub AFailingScriptStopsAtTheLastGoodVersion_AndANewerDatabaseIsRefused()
        Dim token = NewDatabase("1038.000.000")
        Dim req = ReqFolder(
            "<delta version='1038.001.000' kind='update'>insert into manufacturer (lc_manu_id) values (1)</delta>" &
            "<delta version='1038.002.000' kind='update'>insert into manufacturer (lc_manu_id) values (2)" & vbLf & "GO" & vbLf & "insert into no_such_table (x) values (1)</delta>")
        Dim update As New clsDBUpdate(Nothing, 0, req, token)

        Dim current = "1038.000.000"
        ' Returns True although the 1038.002.000 script fails; current stops at 1038.1.0, the last
        ' version that applied.
        Assert.True(update.checkReferencesUpdateRoutine(current, "1038.002.000", True, Nothing, Nothing, False, "", Nothing, Nothing))
        Assert.Equal("1038.1.0", current)
        ' The failing script's first batch is rolled back with it.
        Assert.Equal(1, CInt(Scalar(token, "select count(*) from manufacturer where lc_manu_id in (1, 2)")))

        Dim structure_changed, references_to_check As Boolean
        ' A stored version of 1039 is newer than the 1038.002.000 target, so the structure check
        ' returns -1 and changes nothing.
        Assert.Equal(-1, update.checkDBStructure(DBInfo("1039.-1.-1"), AppMode.Analyst, "1038.002.000", structure_changed, references_to_check, Nothing, Nothing, Nothing, Nothing))
        Assert.False(structure_changed)
    End Sub

End Class
