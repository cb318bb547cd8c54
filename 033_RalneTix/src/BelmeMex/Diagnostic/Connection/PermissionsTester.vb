' Checks whether the login described by a ConnectionToken can select, insert, update, delete and
' execute by running real statements against the db_info table and one stored procedure. Each
' private test runs one statement on the caller's open connection. When a permission is denied,
' the test appends a line to a shared error string and returns False; any other error is rethrown.
' testConnectionRights chains the tests so that they write a temporary row with version_id -1,
' change it to 0 and then remove it, and it folds the outcome into one message. RunDiagnostic runs
' the same tests and returns each result in a one-row table.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient

Namespace BelmeMex.Diagnostic.Connection

    Public Class PermissionsTester

#Region "Public Methods"

        ''' <summary>
        ''' Returns True only when no test that ran met a denial. outputMessage gets a success text,
        ''' the accumulated " - X" lines, or the connection error text if a step threw anything
        ''' other than a denial. Example: if a leftover row has version_id 0 and delete is denied,
        ''' insert, update and the final delete are skipped, so with exec allowed the message is
        ''' just " - Delete".
        ''' </summary>
        Public Function testConnectionRights(ByVal sConnectToken As ConnectionToken, ByRef outputMessage As String) As Boolean

            Dim conn As SqlConnection = Nothing
            Dim ds As DataSet
            Dim errorstr As String = ""
            Dim successBool As Boolean = False


            Try
                conn = New SqlConnection()
                'connects to the database
                conn.ConnectionString = sConnectToken.GenerateConnectionString()

                'select right
                conn.Open()

                ds = New DataSet
                runSelectRightsTest(conn, ds, errorstr)

                ' runSelectRightsTest sets ds to Nothing through its ByRef parameter when select
                ' is denied, so without readable rows every write test and the exec test are
                ' skipped.
                If Not ds Is Nothing Then

                    Dim runDeleteTests As Boolean = True
                    Dim runUpdateTests As Boolean = True
                    ' delete right - must run before oher tests to free up the row
                    Dim drDelete() As DataRow = ds.Tables("db_info").Select("version_id='-1' or version_id='0'")
                    If drDelete.Length > 0 Then
                        runDeleteTests = runDeleteRightsTest(conn, errorstr)
                    End If

                    ' do not run the update right test if the database can't free
                    '   up space and try to rewrite a row
                    If ds.Tables("db_info").Select("version_id='0'").Length > 0 And runDeleteTests = False Then
                        runUpdateTests = False
                    End If

                    ' insert right
                    If runDeleteTests = True Then
                        ' Insert runs only when the matching rows are gone or there were none; it
                        ' adds the -1 row that the update then rewrites to 0.
                        runInsertRightsTest(conn, errorstr)
                    End If

                    ' update right
                    If runUpdateTests = True Then
                        ' Update still runs when insert was skipped, unless a 0 row that could not
                        ' be deleted remains.
                        runUpdateRightsTest(conn, errorstr)
                    End If

                    ' delete right - free up space
                    If runDeleteTests = True Then
                        ' Removes the test row: 0 after a successful update, or still -1 if update
                        ' was denied, since the statement matches both values.
                        runDeleteRightsTest(conn, errorstr)
                    End If

                    ' exec right
                    runExecRightsTest(conn, errorstr)

                End If

                conn.Close()

                ' errorstr only grows inside the private tests, so an empty string means no test
                ' hit a permission denial.
                If errorstr = "" Then
                    outputMessage = "All necessary permissions were found!"
                    successBool = True
                Else
                    outputMessage = errorstr
                    successBool = False
                End If

            Catch ex As Exception
                ' Reached on connection failures and on any non-permission error a test rethrows;
                ' lines already gathered in errorstr are replaced by this message.
                outputMessage = "The following error occurred while connecting to the server" & System.Environment.NewLine & " - " & ex.Message
                successBool = False
                If conn IsNot Nothing Then conn.Close()
            End Try

            Return successBool

        End Function

        ''' <summary>
        ''' The error arguments are literals passed ByRef, so VB copies each into a temporary and
        ''' the helpers' appended lines are lost; only the True/False results are kept. If a step
        ''' throws anything other than a denial, the Select cell is overwritten with the exception
        ''' message and cells not yet filled stay DBNull.
        ''' </summary>
        Public Function RunDiagnostic(ByVal sConnectToken As ConnectionToken) As DataTable

            Dim dT As New DataTable("PermissionsTest")

            ' Columns added without a type default to String, so the Boolean results are stored as
            ' the text "True" or "False".
            dT.Columns.Add("Select")
            dT.Columns.Add("Insert")
            dT.Columns.Add("Update")
            dT.Columns.Add("Delete")
            dT.Columns.Add("Execute")

            ' dependencies
            Dim conn As SqlConnection
            Dim ds As DataSet

            Dim dR As DataRow = dT.NewRow()

            conn = New SqlConnection()

            conn.ConnectionString = sConnectToken.GenerateConnectionString()

            Try
                'connects to the database
                conn.Open()

                ds = New DataSet
                dR("Select") = runSelectRightsTest(conn, ds, "")
                ' This first delete clears leftover -1/0 rows, and insert runs only if it
                ' succeeded; CBool turns the stored text back into a Boolean. Unlike
                ' testConnectionRights, a denied select does not stop the later tests here.
                dR("Delete") = runDeleteRightsTest(conn, "")
                If CBool(dR("Delete")) Then
                    dR("Insert") = runInsertRightsTest(conn, "")
                End If
                dR("Update") = runUpdateRightsTest(conn, "")
                ' The second delete removes the row written by insert and update.
                dR("Delete") = runDeleteRightsTest(conn, "")
                dR("Execute") = runExecRightsTest(conn, "")

                conn.Close()
            Catch ex As Exception
                dR("Select") = ex.Message
                conn.Close()
            End Try

            dT.Rows.Add(dR)

            Return dT

        End Function

#End Region

#Region "Private Methods"

        ''' <summary>
        ''' Fills ds with all db_info rows as the table "db_info", which testConnectionRights then
        ''' searches for leftover test rows. Only an error whose text contains "permission was
        ''' denied" counts as a missing right; anything else, such as a missing table, goes to the
        ''' caller's Catch.
        ''' </summary>
        Private Function runSelectRightsTest(ByRef conn As SqlConnection, ByRef ds As DataSet, ByRef errorStr As String) As Boolean

            Dim sQuery As String = "select * from db_info"
            Dim cmd As New SqlCommand()
            Dim da As New SqlDataAdapter()
            Dim Success As Boolean = False

            cmd.Connection = conn
            cmd.CommandText = sQuery

            da.SelectCommand = cmd

            ' Clear empties every table already in ds so that no stale rows remain; ds must not be
            ' Nothing here.
            ds.Clear()

            Try
                da.Fill(ds, "db_info")
                Success = True

            Catch ex As Exception

                If ex.ToString.ToLower.Contains("permission was denied") Then
                    errorStr += " - Select" + System.Environment.NewLine
                    Success = False
                    ds = Nothing
                Else
                    Throw ex
                End If

            End Try

            Return Success

        End Function


        ''' <summary>
        ''' Adds one row with only version_id set, to -1. Any error other than a denial, such as a
        ''' constraint on the other columns, is rethrown.
        ''' </summary>
        Private Function runInsertRightsTest(ByRef conn As SqlConnection, ByRef errorStr As String) As Boolean

            Dim sQuery As String = "INSERT INTO db_info (version_id) VALUES (-1)"
            Dim cmd As New SqlCommand()
            Dim totRows As Integer
            Dim Success As Boolean = False

            cmd.Connection = conn
            cmd.CommandText = sQuery

            Try
                totRows = cmd.ExecuteNonQuery()
                Success = True
            Catch ex As Exception

                If ex.ToString.ToLower.Contains("permission was denied") Then
                    errorStr += " - Insert" + System.Environment.NewLine
                    Success = False
                Else
                    Throw ex
                End If

            End Try

            Return Success

        End Function

        ''' <summary>
        ''' Rewrites the -1 test row to 0. When no -1 row exists the statement changes nothing but
        ''' still returns True if it runs without error.
        ''' </summary>
        Private Function runUpdateRightsTest(ByRef conn As SqlConnection, ByRef errorStr As String) As Boolean

            Dim sQuery As String = "UPDATE db_info SET version_id=0 WHERE version_id=-1"
            Dim cmd As New SqlCommand()
            Dim totRows As Integer
            Dim Success As Boolean = False

            cmd.Connection = conn
            cmd.CommandText = sQuery

            Try
                totRows = cmd.ExecuteNonQuery()
                Success = True
            Catch ex As Exception

                If ex.ToString.ToLower.Contains("permission was denied") Then
                    errorStr += " - Update" + System.Environment.NewLine
                    Success = False
                Else
                    Throw ex
                End If

            End Try

            Return Success

        End Function

        ''' <summary>
        ''' Deletes every row whose version_id is -1 or 0, whichever step left it. The affected-row
        ''' count is not checked, so deleting nothing still returns True.
        ''' </summary>
        Private Function runDeleteRightsTest(ByRef conn As SqlConnection, ByRef errorStr As String) As Boolean

            Dim sQuery As String = "DELETE from db_info WHERE (version_id=-1 or version_id=0)"
            Dim cmd As New SqlCommand()
            Dim totRows As Integer
            Dim Success As Boolean = False

            cmd.Connection = conn
            cmd.CommandText = sQuery

            Try
                totRows = cmd.ExecuteNonQuery()
                Success = True
            Catch ex As Exception

                If ex.ToString.ToLower.Contains("permission was denied") Then
                    errorStr += " - Delete" + System.Environment.NewLine
                    Success = False
                Else
                    Throw ex
                End If

            End Try

            Return Success

        End Function

        ''' <summary>
        ''' Tests execute permission by calling sp_last_as_sched_audits with two SQL texts as
        ''' varchar(8000) parameters. subQueryString takes the latest gmt_audit per schedule, asset
        ''' and segment site; mainQueryString joins a #LastGMTAudit temporary table back to
        ''' as_schedule_audit and as_schedule. The local DataSet is discarded, because only whether
        ''' the call finishes without a denial matters.
        ''' </summary>
        Private Function runExecRightsTest(ByRef conn As SqlConnection, ByRef errorStr As String) As Boolean

            Dim cmd As New SqlCommand()
            Dim da As New SqlDataAdapter()
            Dim Success As Boolean = False
            Dim subQueryString As String
            Dim mainQueryString As String
            Dim ds As New DataSet

            mainQueryString = "SELECT as_schedule_audit.as_schedule_id, as_schedule_audit.as_sched_audit_db_site, as_schedule_audit.asset_org_site, as_schedule_audit.asset_id, as_schedule_audit.as_sched_audit_db_id, as_schedule_audit.as_sched_audit_type_code, as_schedule.user_tag_ident, #LastGMTAudit.max_gmt_audit, #LastGMTAudit.site_code FROM #LastGMTAudit INNER JOIN as_schedule_audit ON #LastGMTAudit.as_schedule_id = as_schedule_audit.as_schedule_id AND #LastGMTAudit.max_gmt_audit = as_schedule_audit.gmt_audit INNER JOIN as_schedule ON as_schedule_audit.as_schedule_id = as_schedule.as_schedule_id AND as_schedule_audit.asset_org_site = as_schedule.asset_org_site And as_schedule_audit.asset_id = dbo.as_schedule.asset_id GROUP BY as_schedule_audit.as_schedule_id, as_schedule_audit.as_sched_audit_db_site, as_schedule_audit.as_sched_audit_db_id, as_schedule_audit.as_sched_audit_type_code,as_schedule.user_tag_ident, #LastGMTAudit.max_gmt_audit,as_schedule_audit.asset_id, as_schedule_audit.asset_org_site,  #LastGMTAudit.site_code "

            subQueryString = "SELECT as_schedule_audit.as_schedule_id, as_schedule_audit.asset_org_site, as_schedule_audit.asset_id, max(gmt_audit) as 'max_gmt_audit', asset_on_segment.segment_site as 'site_code' FROM as_schedule_audit INNER JOIN asset_on_segment ON as_schedule_audit.asset_org_site = asset_on_segment.asset_org_site AND as_schedule_audit.asset_id = asset_on_segment.asset_id GROUP BY as_schedule_audit.as_schedule_id, as_schedule_audit.asset_id, as_schedule_audit.asset_org_site, asset_on_segment.segment_site "

            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = conn
            cmd.CommandText = "sp_last_as_sched_audits"

            cmd.Parameters.Add("@as_latest_sched_audit", SqlDbType.VarChar, 8000)
            cmd.Parameters("@as_latest_sched_audit").Value = subQueryString

            cmd.Parameters.Add("@as_latest_sched_audit_result", SqlDbType.VarChar, 8000)
            cmd.Parameters("@as_latest_sched_audit_result").Value = mainQueryString

            da.SelectCommand = cmd

            Try
                da.Fill(ds, "sp_last_as_sched_audits")
                Success = True

            Catch ex As Exception

                If ex.ToString.ToLower.Contains("permission was denied") Then
                    errorStr += " - Execute" + System.Environment.NewLine
                    Success = False
                Else
                    Throw ex
                End If

            End Try

            Return Success

        End Function

#End Region

    End Class

End Namespace
