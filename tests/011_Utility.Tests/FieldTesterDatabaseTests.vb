Imports System.Data.SqlClient
Imports SqlServerStandIn

''' <summary>
''' The configuration tool's field tester database page (FormFTDatabase, for a field tester licence, mode 2) on the SQL
''' Server stand-in: its attach button attaches the local database MCEGold_FT from DataSync\db\MCEGold_FT, made from the
''' default database when its files are missing; its clear button puts a fresh copy of the default database in place of the
''' attached one, without sites. The page reads the installed connection file UI\Req\mcegold.dbc and finds DataSync's folder
''' through the registry file beside it (its DataSync row \DataSync\DataSync.dll), under the parent of the folder the program
''' starts from (here the test host's); the clearing time goes to the installed DataSync\Req\sync_record.xml.
''' </summary>
Public MustInherit Class FieldTesterDatabasePage
    Implements IClassFixture(Of StandInFixture)

    Protected Shared ReadOnly ProgramFolder As String =
        Path.GetFullPath(Path.Combine(Path.GetDirectoryName(New Uri(GetType(FieldTesterDatabasePage).Assembly.CodeBase).LocalPath), "..", "..", "..", "install"))

    Protected Shared ReadOnly DataSyncFolder As String = Path.Combine(Path.GetDirectoryName(Application.StartupPath), "DataSync")

    Protected ReadOnly Server As StandInFixture

    Protected Sub New(ByVal server As StandInFixture)
        Me.Server = server
    End Sub

    Protected Shared ReadOnly Property FieldTesterFile As String
        Get
            Return Path.Combine(DataSyncFolder, "db", "MCEGold_FT", "belmemex_db_ft.mdf")
        End Get
    End Property

    ''' <summary>The installation's default database under DataSync\db\default; gives the installed connection file.</summary>
    Protected Shared Function Installation() As String
        If Directory.Exists(DataSyncFolder) Then Directory.Delete(DataSyncFolder, True)
        Directory.CreateDirectory(Path.Combine(DataSyncFolder, "db", "default"))
        For Each name In {"default.mdf", "default.ldf"}
            File.Copy(Path.Combine(ProgramFolder, "DataSync", "db", "default", name), Path.Combine(DataSyncFolder, "db", "default", name))
        Next
        Return Path.Combine(ProgramFolder, "UI", "Req", "mcegold.dbc")
    End Function

    Protected Shared Sub CleanUp(ByVal dbc As String)
        If Directory.Exists(DataSyncFolder) Then Directory.Delete(DataSyncFolder, True)
    End Sub

    ''' <summary>Opens the page as the tool's start page opens it for a field tester licence and clicks the buttons in turn; returns the message boxes, answered Yes.</summary>
    Protected Function ClickOnPage(ByVal dbc As String, ByVal ParamArray handlers() As String) As List(Of String)
        Return ClickOnPage(dbc, Sub()
                                End Sub, handlers)
    End Function

    ''' <summary>As above; first runs the given start on the page's thread (to set up what answers the page's dialogs).</summary>
    Protected Function ClickOnPage(ByVal dbc As String, ByVal start As Action, ByVal ParamArray handlers() As String) As List(Of String)
        Return MessageBoxAnswerer.Run(
            Sub()
                start()
                Dim program = Assembly.LoadFrom(Path.Combine(ProgramFolder, "Utility", "Utility.exe"))
                Using main As Form = CType(Activator.CreateInstance(program.GetType("Utility.FormMain")), Form),
                      page As Form = CType(Activator.CreateInstance(program.GetType("Utility.FormFTDatabase")), Form)
                    CObj(main).dbcFullPath = dbc
                    page.GetType.GetField("MainForm").SetValue(page, main)
                    page.GetType.GetField("MyParent").SetValue(page, main)
                    Dim token As New belmemex.util.ConnectionToken(belmemex.util.ConnectionToken.connectionType.sql, "sa", StandInFixture.Password,
                                                                   "127.0.0.1," & Server.Port, "MCEGold_FT", True, "1433", "",
                                                                   belmemex.util.ConnectionToken.security_mode.None, Nothing, Nothing, 1, 15)
                    CObj(page).formInitialize(token, Nothing, dbc, "", belmemex.util.AppMode.Standard_Database_Mode)
                    page.Show()
                    For Each handler In handlers
                        page.GetType.GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(page, New Object() {page, EventArgs.Empty})
                    Next
                End Using
            End Sub,
            Function(caption, text) DialogResult.Yes)
    End Function

    Protected Function Scalar(ByVal sql As String) As Object
        Using c As New SqlConnection(Server.ConnectionString("MCEGold_FT")), command As New SqlCommand(sql, c)
            c.Open()
            Return command.ExecuteScalar()
        End Using
    End Function

End Class

Public Class FieldTesterAttachTests
    Inherits FieldTesterDatabasePage

    Public Sub New(ByVal server As StandInFixture)
        MyBase.New(server)
    End Sub

    <Fact>
    Public Sub AttachMakesTheFieldTesterDatabaseFromTheDefaultOneAndAttachesIt()
        Dim dbc = Installation()
        Try
            Dim shown = ClickOnPage(dbc, "attachDB_Click")
            Assert.DoesNotContain(shown, Function(box) box.StartsWith("Invalid database connection information."))
            ' The files are missing: the user agrees to take the default ones; the database is attached.
            Assert.Contains(shown, Function(box) box.StartsWith("Files not found|The database files are missing."))
            Assert.Contains("MCEGold|Database has been attached successfully", shown)
            Assert.True(File.Exists(FieldTesterFile))
            Assert.Equal(0, CInt(Scalar("select count(*) from site")))
        Finally
            CleanUp(dbc)
        End Try
    End Sub

    <Fact>
    Public Sub SecurityOpensItsPage()
        Dim dbc = Installation()
        Try
            Assert.DoesNotContain(ClickOnPage(dbc, "securityBtn_Click"), Function(box) box.StartsWith("Invalid Registry Setup|"))
        Finally
            CleanUp(dbc)
        End Try
    End Sub

End Class

Public Class FieldTesterClearTests
    Inherits FieldTesterDatabasePage

    Public Sub New(ByVal server As StandInFixture)
        MyBase.New(server)
    End Sub

    <Fact>
    Public Sub ClearPutsAFreshDefaultDatabaseInPlaceOfTheAttachedOne()
        Dim dbc = Installation()
        Try
            ' The attached field tester database holds a site.
            Server.CreateDatabaseWithSchema("MCEGold_FT")
            Using c As New SqlConnection(Server.ConnectionString("MCEGold_FT")), insert As New SqlCommand("insert into site (site_code, user_tag_ident) values (@code, @name)", c)
                c.Open()
                insert.Parameters.AddWithValue("@code", "0000004D000004D2")
                insert.Parameters.AddWithValue("@name", "North Plant")
                insert.ExecuteNonQuery()
            End Using
            Dim record = Path.Combine(ProgramFolder, "DataSync", "Req", "sync_record.xml")
            Dim shipped = File.ReadAllText(record)
            Dim shown = ClickOnPage(dbc, "clearDB_Click")
            Dim cleared As String = "", up As String = "", down As String = ""
            belmemex.util.synchHistory.getSyncHistory(record, up, down, cleared)
            File.WriteAllText(record, shipped)
            Assert.Contains(shown, Function(box) box.StartsWith("Clear local database?|Clearing the database will remove all data on the local database."))
            Assert.Contains("MCEGold|Local database cleared", shown)
            Assert.True(File.Exists(FieldTesterFile))
            Assert.Equal(0, CInt(Scalar("select count(*) from site")))
            Assert.StartsWith(DateTime.UtcNow.Year.ToString, cleared)
        Finally
            CleanUp(dbc)
        End Try
    End Sub

End Class

Public Class FieldTesterBackupTests
    Inherits FieldTesterDatabasePage

    Public Sub New(ByVal server As StandInFixture)
        MyBase.New(server)
    End Sub

    <Fact>
    Public Sub BackupCopiesTheDatabaseFilesIntoABackupFolderAndAttachesTheDatabaseAgain()
        Dim dbc = Installation()
        Try
            ' The backup window the page opens as a dialog: its Backup button is clicked, its message read, and it is closed.
            Dim message As String = Nothing
            Dim clickBackup = Sub()
                                  Dim clicker As New Timer With {.Interval = 200}
                                  AddHandler clicker.Tick,
                                      Sub()
                                          Dim window = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType.Name = "FormCreateBackup")
                                          If window Is Nothing Then Return
                                          clicker.Stop()
                                          CType(window.Controls.Find("backupBtn", True)(0), Button).PerformClick()
                                          message = window.Controls.Find("infoLabel", True)(0).Text
                                          window.Close()
                                      End Sub
                                  clicker.Start()
                              End Sub
            Dim shown = ClickOnPage(dbc, clickBackup, "attachDB_Click", "backupDBBtn_Click")
            Assert.Contains("MCEGold|Database has been attached successfully", shown)
            Assert.StartsWith("Database backup successfuly created in folder", message)
            Dim backups = Directory.GetDirectories(Path.GetDirectoryName(FieldTesterFile), "Backup_*")
            Assert.Single(backups)
            For Each file In {FieldTesterFile, Path.ChangeExtension(FieldTesterFile, ".ldf")}
                Assert.Equal(IO.File.ReadAllBytes(file), IO.File.ReadAllBytes(Path.Combine(backups(0), Path.GetFileName(file))))
            Next
            Assert.Equal(0, CInt(Scalar("select count(*) from site")))
        Finally
            CleanUp(dbc)
        End Try
    End Sub

End Class
