' Exercises the configuration tool's diagnostics and database pages against databases made per
' test on the fixture's server, loading Utility.exe from install\Utility and calling private
' handlers by reflection. Scan builds a ConnectionToken for the database, initialises
' FormDiagnostics in the doubleLocalDBEE mode, then runs the scan twice in one window and returns
' both status texts. The update tests set db_info's version to 1039 or 1041 and copy Setup.isn
' into the test host's start folder for the length of the run. They then invoke the database
' page's update button, answering every box Yes, and press the update window's own buttons through
' MessageBoxAnswerer's window callback. Afterwards they check the version stored in db_info or the
' status message shown.
Imports System.Data.SqlClient
Imports SqlServerStandIn

''' <summary>
''' The configuration tool's local database diagnostics (FormDiagnostics, opened from the database page for the local
''' database) on a database of the SQL Server stand-in: the scan goes through the database's sites and assets and finds nothing to repair in a clean one, and again on a second scan in the same window.
''' The database page's update button brings a database of the previous version to the program's (Setup.isn beside the tool)
''' with the delta list and rights list beside the installed connection file (UI\Req).
''' </summary>
Public Class DatabasePageTests
    Implements IClassFixture(Of StandInFixture)

    ''' <summary>
    ''' Resolved as in the other page tests: three folders up from the test assembly, then
    ''' install\Utility.
    ''' </summary>
    Private Shared ReadOnly ProgramFolder As String =
        Path.GetFullPath(Path.Combine(Path.GetDirectoryName(New Uri(GetType(DatabasePageTests).Assembly.CodeBase).LocalPath), "..", "..", "..", "install", "Utility"))

    Private ReadOnly _server As StandInFixture

    Public Sub New(ByVal server As StandInFixture)
        _server = server
    End Sub

    ''' <summary>Runs the diagnostics page's scan twice in the same window on the database as the database page opens it (local database mode).</summary>
    Private Function Scan(ByVal database As String) As String()
        ' One entry per scan, in run order, so the result compares against a two-element array.
        Dim status As New List(Of String)
        MessageBoxAnswerer.Run(
            Sub()
                Dim program = Assembly.LoadFrom(Path.Combine(ProgramFolder, "Utility.exe"))
                Using main As Form = CType(Activator.CreateInstance(program.GetType("Utility.FormMain")), Form),
                      page As Form = CType(Activator.CreateInstance(program.GetType("Utility.FormDiagnostics")), Form)
                    ' Only MainForm is set; the connection comes from the token below rather than
                    ' from a connection file.
                    page.GetType.GetField("MainForm").SetValue(page, main)
                    ' The server is the fixture's host,port form and the database the test's own;
                    ' the other arguments match the token the update tests hand FormDataBase.
                    Dim token As New belmemex.util.ConnectionToken(belmemex.util.ConnectionToken.connectionType.sql, "sa", StandInFixture.Password,
                                                                   "127.0.0.1," & _server.Port, database, True, "1433", "",
                                                                   belmemex.util.ConnectionToken.security_mode.None, Nothing, Nothing, 1, 15)
                    CObj(page).formInitialize(belmemex.util.AppMode.doubleLocalDBEE, token)
                    page.Show()
                    ' The second run in the same window checks that state left by the first scan
                    ' does not change the result.
                    For run = 1 To 2
                        page.GetType.GetMethod("runScanPB_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(page, New Object() {page, EventArgs.Empty})
                        ' Invoke runs the handler synchronously, so the label already holds that
                        ' scan's outcome when it is read.
                        status.Add(page.Controls.Find("statusLabel", True)(0).Text)
                    Next
                End Using
            End Sub,
            Function(caption, text) DialogResult.OK)
        Return status.ToArray
    End Function

    <Fact>
    Public Sub AScanOfACleanDatabaseFindsNoFaultyData_AndSoDoesTheNextScan()
        Dim database = "utilitydiag" & Guid.NewGuid.ToString("N").Substring(0, 8)
        _server.CreateDatabaseWithSchema(database)
        ' A motor on the site's segment with two saved standard tests, a phase resistance each.
        Dim asset = Guid.NewGuid, segment = Guid.NewGuid, location = Guid.NewGuid
        Using c As New SqlConnection(_server.ConnectionString(database))
            c.Open()
            ' The rows build one chain: a site, its segment, a motor on that segment, one
            ' measurement location, then two test events and one reading for each. Each row refers
            ' to keys inserted before it.
            For Each statement In {"insert into site (site_code, user_tag_ident) values (@site, 'North Plant')",
                                   "insert into segment (segment_UUID, user_tag_ident, rstat_type_code) values (@segment, 'Pump House', 1)",
                                   "insert into segment_on_site (site_code, segment_UUID, rstat_type_code) values (@site, @segment, 1)",
                                   "insert into asset (UUID, asset_uuid, as_type_code, as_db_site, as_db_id, asset_org_site, user_tag_ident, rstat_type_code) values (@asset, @asset, 1, 'BELMEMEX', 1, @site, 'Motor 1', 1)",
                                   "insert into asset_on_segment (asset_UUID, segment_uuid, gmt_installed, asset_org_site, segment_site, rstat_type_code) values (@asset, @segment, '2024-01-01', @site, @site, 1)",
                                   "insert into meas_location (UUID, meas_loc_id, lc_belmemex_mloc_id, meas_loc_site, asset_UUID, lc_belmemex_as_sect_id, ml_db_id, ml_db_site, ml_type_code, asset_org_site) values (@location, 29, 29, @site, @asset, 1, 1, 'BELMEMEX', 29, @site)",
                                   "insert into belmemex_test_event (asset_UUID, gmt_event, test_type_id, belmemex_as_sect_id, asset_org_site, belmemex_tech_class_id, baseline, lc_test_status) values (@asset, '2024-06-01 08:00:00', 5, 1, @site, 1, 0, 1), (@asset, '2024-07-01 08:00:00', 5, 1, @site, 1, 0, 1)",
                                   "insert into mevent_num_data (meas_loc_site, meas_loc_UUID, meas_loc_id, gmt_event, lc_status, data_value, eu_db_site, eu_db_id, eu_type_code) values (@site, @location, 29, '2024-06-01 08:00:00', 0, 1.31, 'BELMEMEX', 1, 1), (@site, @location, 29, '2024-07-01 08:00:00', 0, 1.33, 'BELMEMEX', 1, 1)"}
                ' Every statement gets all four parameters whether it uses them or not, so one
                ' loop serves all eight.
                Using insert As New SqlCommand(statement, c)
                    ' Every row uses the same site code, which keeps the site, segment, asset and
                    ' readings linked.
                    insert.Parameters.AddWithValue("@site", "0000004D000004D2")
                    insert.Parameters.AddWithValue("@segment", segment)
                    insert.Parameters.AddWithValue("@asset", asset)
                    insert.Parameters.AddWithValue("@location", location)
                    insert.ExecuteNonQuery()
                End Using
            Next
        End Using
        ' Both scans are expected to give the same clean result.
        Assert.Equal({"No faulty data was found.", "No faulty data was found."}, Scan(database))
    End Sub

    <Fact>
    Public Sub TheUpdateButtonBringsADatabaseOfThePreviousVersionToTheProgramsVersion()
        Dim database = "utilityupdate" & Guid.NewGuid.ToString("N").Substring(0, 8)
        _server.CreateDatabaseWithSchema(database)
        Dim document As Byte() = Nothing
        ' The licence document here holds only a licensed seat count; the update writes it into
        ' db_info together with the version.
        belmemex.util.General.WriteEncodedXMLFile("<db_info><seats><licensed>1</licensed></seats></db_info>", document)
        ' Version 1039 sits below the 1040.0.0 the update window's title names, so the page treats
        ' this database as older.
        Using c As New SqlConnection(_server.ConnectionString(database)), insert As New SqlCommand("update db_info set version_id = 1039, db_version = '1039.0.0', data_value = @d", c)
            c.Open()
            insert.Parameters.Add("@d", SqlDbType.Image).Value = document
            insert.ExecuteNonQuery()
        End Using
        ' The tool reads Setup.isn from the folder it starts from: here the test host's.
        Dim setup_isn = Path.Combine(Application.StartupPath, "Setup.isn")
        ' Overwriting lets a copy left behind by an earlier run be replaced rather than make
        ' File.Copy fail.
        File.Copy(Path.Combine(ProgramFolder, "Setup.isn"), setup_isn, True)
        Dim title As String = "", atDetach As String = "", updateShown As Boolean
        Try
            MessageBoxAnswerer.Run(
                Sub()
                    Dim program = Assembly.LoadFrom(Path.Combine(ProgramFolder, "Utility.exe"))
                    Using main As Form = CType(Activator.CreateInstance(program.GetType("Utility.FormMain")), Form),
                          page As Form = CType(Activator.CreateInstance(program.GetType("Utility.FormDataBase")), Form)
                        ' Points the main window at the installed connection file, beside which
                        ' the delta and rights lists lie.
                        CObj(main).dbcFullPath = Path.Combine(ProgramFolder, "..", "UI", "Req", "mcegold.dbc")
                        page.GetType.GetField("MainForm").SetValue(page, main)
                        CObj(page).formInitialize(New belmemex.util.ConnectionToken(belmemex.util.ConnectionToken.connectionType.sql, "sa", StandInFixture.Password,
                                                                   "127.0.0.1," & _server.Port, database, True, "1433", "", belmemex.util.ConnectionToken.security_mode.None, Nothing, Nothing, 1, 15))
                        page.Show()
                        ' The older database's page offers Update database and leaves Detach free to press.
                        Dim detach = page.Controls.Find("detachDBBtn", True)(0)
                        ' Hit-tests the centre of the Detach button among the parent's visible
                        ' children. If another control covered that point, its name would come
                        ' back instead of detachDBBtn. With Left 10 and Width 81, the x is 10 + 81
                        ' \ 2 = 50 by integer division.
                        atDetach = detach.Parent.GetChildAtPoint(New Drawing.Point(detach.Left + detach.Width \ 2, detach.Top + detach.Height \ 2), GetChildAtPointSkip.Invisible).Name
                        updateShown = page.Controls.Find("updateDBBtn", True)(0).Visible
                        ' Every confirmation is answered Yes, and the window callback below
                        ' presses Update once the update window opens.
                        page.GetType.GetMethod("updateDBBtn_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(page, New Object() {page, EventArgs.Empty})
                    End Using
                End Sub,
                Function(caption, text) DialogResult.Yes,
                Sub(window)
                    ' The update window: its Update button.
                    title = window.Text
                    ' PerformClick runs the update window's Update button as a user click would,
                    ' while the window is open.
                    CType(window.Controls.Find("updateDBBtn", True)(0), Button).PerformClick()
                End Sub)
        Finally
            ' Removed in Finally so a failing test does not leave Setup.isn in the test host's
            ' folder.
            File.Delete(setup_isn)
        End Try
        Assert.True(updateShown)
        Assert.Equal("detachDBBtn", atDetach)
        Assert.Equal("Database Update - 1040.0.0", title)
        ' The row is found by the version_id the test set, 1039, and its db_version is expected to
        ' read the update's 1040.0.0.
        Using c As New SqlConnection(_server.ConnectionString(database)), query As New SqlCommand("select db_version from db_info where version_id = 1039", c)
            c.Open()
            Assert.Equal("1040.0.0", query.ExecuteScalar())
        End Using
    End Sub

    <Fact>
    Public Sub TheUpdateWindowOfANewerDatabaseCanBeClosedAfterItsMessage()
        Dim database = "utilitynewer" & Guid.NewGuid.ToString("N").Substring(0, 8)
        _server.CreateDatabaseWithSchema(database)
        ' Version 1041 lies above the 1040.0.0 the update targets, which leads the window to
        ' refuse it.
        Using c As New SqlConnection(_server.ConnectionString(database)), update As New SqlCommand("update db_info set version_id = 1041, db_version = '1041.0.0'", c)
            c.Open()
            update.ExecuteNonQuery()
        End Using
        Dim setup_isn = Path.Combine(Application.StartupPath, "Setup.isn")
        File.Copy(Path.Combine(ProgramFolder, "Setup.isn"), setup_isn, True)
        Dim shown As List(Of String), closeEnabled As Boolean
        Try
            shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim program = Assembly.LoadFrom(Path.Combine(ProgramFolder, "Utility.exe"))
                    Using main As Form = CType(Activator.CreateInstance(program.GetType("Utility.FormMain")), Form),
                          page As Form = CType(Activator.CreateInstance(program.GetType("Utility.FormDataBase")), Form)
                        CObj(main).dbcFullPath = Path.Combine(ProgramFolder, "..", "UI", "Req", "mcegold.dbc")
                        page.GetType.GetField("MainForm").SetValue(page, main)
                        CObj(page).formInitialize(New belmemex.util.ConnectionToken(belmemex.util.ConnectionToken.connectionType.sql, "sa", StandInFixture.Password,
                                                                   "127.0.0.1," & _server.Port, database, True, "1433", "", belmemex.util.ConnectionToken.security_mode.None, Nothing, Nothing, 1, 15))
                        page.Show()
                        page.GetType.GetMethod("updateDBBtn_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(page, New Object() {page, EventArgs.Empty})
                    End Using
                End Sub,
                Function(caption, text) DialogResult.Yes,
                Sub(window)
                    ' The callback may receive other windows; only the update window is acted on.
                    If window.GetType.Name <> "FormDBUpdate" Then Return
                    CType(window.Controls.Find("updateDBBtn", True)(0), Button).PerformClick()
                    Dim closeBtn = CType(window.Controls.Find("closeBtn", True)(0), Button)
                    ' Enabled is read before the click, since clicking Close may dispose the
                    ' window.
                    closeEnabled = closeBtn.Enabled
                    closeBtn.PerformClick()
                    ' If the Close button left the window open, it is closed directly so the
                    ' page's call can return.
                    If window.Visible Then window.Close()
                End Sub)
        Finally
            File.Delete(setup_isn)
        End Try
        ' The refusal reaches the user as a box captioned Status with this text.
        Assert.Contains("Status|Database is newer than this update version allows. Please contact Tech Support.", shown)
        Assert.True(closeEnabled)
    End Sub

End Class
