' Copies user accounts into the SQL Server agent tables and makes sure the fixed administrator and
' system agents exist. InsertAdminUser checks for the ADMINISTRATOR and SYSTEM rows before writing
' them, always adds an agent_on_site row, and publishes the administrator's UUID and site in the
' shared Administrator_Agent_UUID and Administrator_Org_Agent_Site fields. InsertUsers reads
' belmemex_agent and TestNotes from the Access database through the OLE DB connection, but writes
' agent and belmemex_agent rows through the instance's _sqlConnection. Each agent InsertUsers
' creates is also added to the in-memory _dsAgents "Agents" table. Neither function rethrows: on
' error each returns False and writes details to the open file number it was given.
Option Strict Off
Option Explicit On

Imports System.data.oledb
Imports System.data.sqlclient

Partial Public Class clsconvert


#Region "Class Variables"

#End Region

#Region "COMMENTS"

    '------------------------------------------------------------
    'Name:      InsertUsers
    'Inputs:    access_ole_connection, dsUsers, ifilenum
    'Returns:   Boolean
    'Purpose:   takes the users in dsUsers
    ' and attempts to match the logon in belmemex_agent of the Access DB
    ' 1) if there's only 1 match then insert an agent record using its belmemex_agent_uuid
    ' 2) otherwise create belmemex_agent and agent records using the data of dsUsers
    ' afterwards agent records are created for the users of TestNotes that don't exist yet
    '------------------------------------------------------------

#End Region

#Region "Insert Functions"
    ''' <summary>
    ''' The command runs on whatever connection it carries. The connection is opened only if it was
    ''' closed, and the Finally block closes it again even when ExecuteNonQuery throws. A connection
    ''' that was already open is left open, so callers sharing _sqlConnection keep the state they
    ''' had.
    ''' </summary>
    Private Shared Sub ExecuteParameterizedNonQuery(ByVal cmd As SqlCommand)
        Dim wasClosed As Boolean = (cmd.Connection.State = System.Data.ConnectionState.Closed)
        If wasClosed Then cmd.Connection.Open()
        Try
            cmd.ExecuteNonQuery()
        Finally
            If wasClosed Then cmd.Connection.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Neither parameter is read, so every call returns a new random GUID string whatever site or
    ''' file number is passed.
    ''' </summary>
    Private Function GetNewAgentID(ByVal org_agent_site As String, ByVal ifilenum As Short) As String

        Return System.Guid.NewGuid.ToString

    End Function

    ''' <summary>
    ''' Makes sure the ADMINISTRATOR agent and the SYSTEM agent and belmemex_agent rows exist, and adds
    ''' an agent_on_site row for the administrator. Returns False after logging if any step throws.
    ''' The shared administrator fields are set only if the run reaches that point.
    ''' </summary>
    Public Shared Function InsertAdminUser(ByVal sql_connection As SqlConnection, ByVal site_code As String, ByVal db_id As String, ByVal file_num As Short, _
    ByRef tracking_string As String) As Boolean
        ' Each statement is built into this variable before it runs, so the Catch block can write
        ' the SQL being executed, or the last one built, to the error log.
        Dim cmdInsertProgDemo As String = ""
        Dim sCurrentTime As String = ""
        Dim sUsername As String = "Administrator"
        Dim _sql As String     ' holds sql statements
        Dim dsAdminUserExists As New DataSet
        Dim daCheckAdminUser As SqlDataAdapter
        Dim drAdminNewUsr As DataRow
        Dim bAdminUserExists As Boolean
        Dim sAdminOrgAgentSite As String
        Dim sAdminAgentUUID As String
        Try

            ' One timestamp is taken per call, so every row written below gets the same
            ' gmt_last_updated value.
            sCurrentTime = clsUtil.GetNowGMT()

            sUsername = "Administrator"
            ' The fresh GUID is kept only when no administrator exists; otherwise it is replaced
            ' by the existing row's agent_uuid.
            sAdminAgentUUID = System.Guid.NewGuid.ToString

            ' The lookup uses the upper-cased, trimmed name, which is how the agent insert below
            ' stores it, so a row written by an earlier run is found again.
            _sql = "Select * from agent where name = '" & UCase(clsUtil.Trim(sUsername)) & "'"

            ' The one DataSet is reused for three lookups, and clearing its tables before each
            ' Fill makes each row count reflect only the current query.
            dsAdminUserExists.Tables.Clear()
            daCheckAdminUser = New SqlDataAdapter(_sql, sql_connection)
            daCheckAdminUser.Fill(dsAdminUserExists, "agent")

            If dsAdminUserExists.Tables("agent").Rows.Count > 0 Then
                ' agent exists
                bAdminUserExists = True
                ' When several agent rows carry this name, only the first is used for the UUID and
                ' site.
                drAdminNewUsr = dsAdminUserExists.Tables("agent").Rows(0)
                sAdminAgentUUID = drAdminNewUsr("agent_uuid").ToString
                ' The existing row's org_agent_site is kept and may differ from site_code; Option
                ' Strict Off lets the object convert implicitly, and a DBNull here throws into the
                ' Catch.
                sAdminOrgAgentSite = drAdminNewUsr("org_agent_site")
            Else
                ' agent does not exist
                bAdminUserExists = False
                ' A new administrator belongs to the caller's site_code, which then becomes its
                ' org_agent_site in agent_on_site as well.
                sAdminOrgAgentSite = site_code
            End If

            ' belmemex_agent, agent and agent_role are written only for a new administrator, all with
            ' the same sAdminAgentUUID.
            If bAdminUserExists = False Then

                'do insert
                tracking_string &= "inserting belmemex_agent..." & Environment.NewLine
                ' first_name, last_name, logon, wv_id and alias all get "Administrator" as
                ' written; only agent.name and agent_role.name are upper-cased.
                cmdInsertProgDemo = "Insert into belmemex_agent (agent_uuid, first_name, last_name, logon, wv_id, alias, " &
                            "status, default_ag_role_db_site, default_ag_role_db_id, default_ag_role_type_code, " &
                            "gmt_last_updated, last_upd_db_site, last_upd_db_id, rstat_type_code, password, " &
                            "agent_creation_orig) values ('" & sAdminAgentUUID & "', '" & sUsername & "', '" & sUsername & "', '" &
                            sUsername & "','" & sUsername & "', '" & sUsername & "',1, 107991887 ,0 , 1, '" & sCurrentTime & " ', '" & _
                            site_code & "', " & db_id & ", 1, '',0)"
                clsUtil.ExecuteNonQuery(sql_connection, cmdInsertProgDemo)

                tracking_string &= "inserting agent..." & Environment.NewLine
                cmdInsertProgDemo = "Insert into agent (org_agent_site, agent_uuid, agent_db_site, agent_db_id, " & _
                        "agent_type_code, name, gmt_last_updated, last_upd_db_site, last_upd_db_id, rstat_type_code, lc_status) " & _
                        "values ('" & site_code & "', '" & sAdminAgentUUID & "', '0000000000000000', 1, 3,'" & UCase(clsUtil.Trim(sUsername)) & _
                        "','" & sCurrentTime & "', '" & site_code & "', " & db_id & ", 1, 1)"
                clsUtil.ExecuteNonQuery(sql_connection, cmdInsertProgDemo)

                tracking_string &= "inserting agent_role..." & Environment.NewLine
                cmdInsertProgDemo = "Insert into agent_role (org_agent_site, agent_uuid, ag_role_db_site, ag_role_db_id, " & _
                      "ag_role_type_code, name, gmt_last_updated, last_upd_db_site, last_upd_db_id, rstat_type_code) values " & _
                      "('" & site_code & "', '" & sAdminAgentUUID & "', '000003F0066FD34F', 0, 1,'" & UCase(clsUtil.Trim(sUsername)) & "','" & sCurrentTime & "', '" & _
                      site_code & "', " & db_id & ", 1)"
                clsUtil.ExecuteNonQuery(sql_connection, cmdInsertProgDemo)
            End If


            ' After this point the shared fields hold either the existing row's values or the new
            ' GUID with site_code, whichever branch ran above.
            Administrator_Agent_UUID = sAdminAgentUUID
            Administrator_Org_Agent_Site = sAdminOrgAgentSite

            ' No lookup comes before this insert, so every call tries to add an agent_on_site row
            ' for the administrator, whether or not it was just created.
            tracking_string &= "inserting agent_on_site..." & Environment.NewLine
            cmdInsertProgDemo = "Insert into agent_on_site (org_agent_site, agent_uuid, site_code, lc_status, " & _
                            "gmt_last_updated, last_upd_db_site, last_upd_db_id, rstat_type_code) values ('" & sAdminOrgAgentSite & "', '" & sAdminAgentUUID & "', " & _
                        "'" & site_code & "', 1, '" & sCurrentTime & "', '" & site_code & "', 0, 1)"
            clsUtil.ExecuteNonQuery(sql_connection, cmdInsertProgDemo)

            ' The SYSTEM agent is matched on both name and the fixed Guid.Empty id, so a
            ' SYSTEM-named row with another UUID does not stop this insert.
            _sql = "Select * from agent where name = '" & UCase("system") & "' and agent_uuid = '" & Guid.Empty.ToString & "'"
            dsAdminUserExists.Tables.Clear()
            Dim daCheckSystemUser As New SqlDataAdapter(_sql, sql_connection)
            daCheckSystemUser.Fill(dsAdminUserExists, "agent")
            If dsAdminUserExists.Tables("agent").Rows.Count < 1 Then
                tracking_string &= "inserting SYSTEM agent..." & Environment.NewLine
                cmdInsertProgDemo = "Insert into agent (org_agent_site, agent_uuid, agent_db_site, agent_db_id, " & _
                        "agent_type_code, name, gmt_last_updated, last_upd_db_site, last_upd_db_id, rstat_type_code, lc_status) " & _
                        "values ('000003F0066FD34F', '" & Guid.Empty.ToString & "', '0000000000000000', 1, 5,'" & UCase("system") & _
                        "','" & sCurrentTime & "', '" & site_code & "', " & db_id & ", 1, 0)"
                clsUtil.ExecuteNonQuery(sql_connection, cmdInsertProgDemo)
            End If

            ' This check is made apart from the agent check, by agent_uuid alone, so either SYSTEM
            ' row can be created without the other.
            _sql = "Select * from belmemex_agent where agent_uuid = '" & Guid.Empty.ToString & "'"
            dsAdminUserExists.Tables.Clear()
            Dim daCheckSystemPpntUser As New SqlDataAdapter(_sql, sql_connection)
            daCheckSystemPpntUser.Fill(dsAdminUserExists, "belmemex_agent")

            If dsAdminUserExists.Tables("belmemex_agent").Rows.Count < 1 Then
                tracking_string &= "inserting SYSTEM belmemex_agent..." & Environment.NewLine
                cmdInsertProgDemo = "Insert into belmemex_agent (agent_uuid, first_name, last_name, logon, password, wv_id, " & _
                             "alias, gmt_last_updated, last_upd_db_site, last_upd_db_id, rstat_type_code, lc_IsPending) values " & _
                             "('" & Guid.Empty.ToString & "','" & UCase("system") & "','" & UCase("system") & "','" & UCase("system") & _
                             "','<SYSTEM_PASSWORD>','" & UCase("system") & "','" & UCase("system") & "','" & sCurrentTime & "', '" & _
                             site_code & "', " & db_id & ", 1, 0)"
                clsUtil.ExecuteNonQuery(sql_connection, cmdInsertProgDemo)
            End If

            daCheckAdminUser.Dispose()
            daCheckSystemUser.Dispose()
            daCheckSystemPpntUser.Dispose()

            Return True

        Catch exc As Exception
            ' The caller's tracking string gets exc.Message, while the log file gets the Err
            ' fields, which VB sets from the caught exception. file_num must be a file opened for
            ' output, or PrintLine itself throws out of this Catch.
            tracking_string &= "Error Occurred In Function InsertAdminUser: " & exc.Message & Environment.NewLine
            InsertAdminUser = False
            PrintLine(file_num, Now & vbCrLf _
                   & "Error Occurred In Function InsertAdminUser: " & Err.Description & vbCrLf _
                   & "Number: " & Err.Number & vbCrLf _
                   & "Source: " & Err.Source & vbCrLf _
                   & "cmdInsertUser: " & cmdInsertProgDemo & vbCrLf)
        End Try
    End Function

    ''' <summary>
    ''' Besides its parameters, this relies on instance state: mGlobal_sOrigDB, mGlobal_iSiteCode,
    ''' mGlobal_iDbId, _sqlConnection, _fillRefTbl, and _dsAgents, whose "Agents" table needs
    ''' org_agent_site, agent_uuid and agent_name columns.
    ''' </summary>
    Public Function InsertUsers(ByRef access_ole_connection As OleDbConnection, ByRef dsUsers As DataSet, ByVal ifilenum As Short) As Boolean
        Dim cmdInsertProgDemo As String = ""
        Dim cmdInsertProgParticip As String = ""
        Dim sCurrentTime As String = ""
        Dim sQuery As String
        Dim iCount As Short
        Dim sUserName As String = ""
        Dim sFullName As String = ""
        Dim sFirstName As String = ""
        Dim sLastName As String = ""
        Dim sEName As String = ""
        Dim ds As New DataSet
        Dim dsAgentExists As New DataSet
        Dim da As OleDbDataAdapter
        Dim drTest As DataRow
        Dim drUser As DataRow
        Dim drNewUser As DataRow
        Dim sCurrentID As Object

        Try

            ' The distinct TestNotes users are loaded before any insert, and the second loop below
            ' uses them once every dsUsers row has been written.
            sQuery = "Select distinct user from [" & mGlobal_sOrigDB & "].[TestNotes] where user <> 'system'"
            da = New OleDbDataAdapter(sQuery, access_ole_connection)
            da.Fill(ds, "TestUsers")

            sCurrentTime = clsUtil.GetNowGMT()
            iCount = 0
            For Each drUser In dsUsers.Tables(0).Rows

                ' Name is always decrypted. fullname is decrypted only when not DBNull; otherwise
                ' it becomes an empty string, which leaves first and last name empty.
                sUserName = DecryptField(drUser("Name"))

                If Not IsDBNull(drUser("fullname")) Then
                    sFullName = DecryptField(drUser("fullname"))
                Else
                    sFullName = ""
                End If

                ' check if the user already exists in belmemex_agent
                sQuery = "Select * from [belmemex_agent] where logon = ?"
                ' A new DataSet on each pass means Tables(0) holds only the current user's logon
                ' matches.
                dsAgentExists = New DataSet
                da = New OleDbDataAdapter(sQuery, access_ole_connection)
                ' If() sends an empty string when DecryptField returns Nothing. OLE DB binds "?"
                ' placeholders by position, so the "@logon" name plays no part in matching.
                da.SelectCommand.Parameters.AddWithValue("@logon", If(sUserName, ""))
                da.Fill(dsAgentExists, "BELMEMEXAgent")

                ' The name splits at the first space. For "Mary Ann Lee", InStr gives 5, first =
                ' Left(4) = "Mary", last = Right(12-4-1 = 7) = "Ann Lee", alias "Ann Lee, Mary". A
                ' single word such as "Cher" fills both parts, giving "Cher, Cher".
                If InStr(sFullName, " ") > 0 Then
                    sFirstName = Left(sFullName, InStr(sFullName, " ") - 1)
                    sLastName = Right(sFullName, Len(sFullName) - Len(sFirstName) - 1)
                Else
                    sFirstName = sFullName
                    sLastName = sFullName
                End If
                sEName = sLastName & ", " & sFirstName

                ' Exactly one logon match reuses that belmemex_agent_uuid and inserts only the agent
                ' row. Zero or several matches create a new belmemex_agent and agent pair under a new
                ' GUID. Only this second path adds the user to the Agents list.
                If dsAgentExists.Tables(0).Rows.Count = 1 Then
                    ' The SQL Server agent row takes its agent_uuid from the Access row's
                    ' belmemex_agent_uuid, so the two databases share the id. Only the name and
                    ' uuid are parameters; the site, db id and timestamp are concatenated in.
                    cmdInsertProgDemo = "Insert into agent (org_agent_site, agent_uuid, agent_db_site, agent_db_id, " & _
                        "agent_type_code, name,gmt_last_updated, last_upd_db_site, last_upd_db_id, rstat_type_code, " & _
                        "lc_status) values ('" & mGlobal_iSiteCode & "', @agent_uuid, '0000000000000000', 1, 3, @name" & _
                        ",'" & sCurrentTime & "', '" & mGlobal_iSiteCode & "', " & mGlobal_iDbId & ", 1, 0)"
                    Using cmd As New SqlCommand(cmdInsertProgDemo, _sqlConnection)
                        cmd.Parameters.AddWithValue("@agent_uuid", dsAgentExists.Tables(0).Rows(0)("belmemex_agent_uuid"))
                        cmd.Parameters.AddWithValue("@name", UCase(clsUtil.Trim(sUserName)))
                        ExecuteParameterizedNonQuery(cmd)
                    End Using
                Else

                    ' insert
                    drNewUser = _dsAgents.Tables("Agents").NewRow
                    ' sCurrentID is an Object holding the GUID string. It goes into both inserts
                    ' and the Agents row, which ties the three together.
                    sCurrentID = System.Guid.NewGuid.ToString

                    ' belmemex_agent and agent share sCurrentID, so they must both use the same value.
                    cmdInsertProgDemo = "Insert into belmemex_agent (agent_uuid, first_name, last_name, logon, wv_id, " & _
                        "alias, gmt_last_updated, last_upd_db_site, last_upd_db_id, rstat_type_code) values ('" & _
                        sCurrentID & "', @first_name, @last_name, @logon, @wv_id, @alias, '" & sCurrentTime & "', '" & _
                        mGlobal_iSiteCode & "', " & mGlobal_iDbId & ", 1)"
                    Using cmd As New SqlCommand(cmdInsertProgDemo, _sqlConnection)
                        cmd.Parameters.AddWithValue("@first_name", sFirstName)
                        cmd.Parameters.AddWithValue("@last_name", sLastName)
                        cmd.Parameters.AddWithValue("@logon", sUserName)
                        cmd.Parameters.AddWithValue("@wv_id", sUserName)
                        cmd.Parameters.AddWithValue("@alias", sEName)
                        ExecuteParameterizedNonQuery(cmd)
                    End Using

                    dsAgentExists = New DataSet
                    cmdInsertProgDemo = "Insert into agent (org_agent_site, agent_uuid, agent_db_site, agent_db_id," &
                        "agent_type_code, name,gmt_last_updated, last_upd_db_site, last_upd_db_id,rstat_type_code, lc_status) " &
                        "values ('" & mGlobal_iSiteCode & "', '" & sCurrentID & "', '" &
                            "0000000000000000" & "', 1, 3," & " @name,'" & sCurrentTime & "', '" & mGlobal_iSiteCode & "', " & mGlobal_iDbId & ", 1, 0)"
                    Using cmd As New SqlCommand(cmdInsertProgDemo, _sqlConnection)
                        cmd.Parameters.AddWithValue("@name", UCase(clsUtil.Trim(sUserName)))
                        ExecuteParameterizedNonQuery(cmd)
                    End Using


                    ' add user to agent list
                    drNewUser("org_agent_site") = mGlobal_iSiteCode
                    drNewUser("agent_uuid") = sCurrentID
                    drNewUser("agent_name") = sUserName
                    _dsAgents.Tables("Agents").Rows.Add(drNewUser)
                End If

                cmdInsertProgDemo = ""
                cmdInsertProgParticip = ""
                iCount += 1
            Next

            ' Second pass: each TestNotes user is looked up by upper-cased, trimmed name within
            ' this site. Users inserted in the first loop match here and take the update branch,
            ' while users found only in TestNotes get an agent row with lc_status 2 and no
            ' belmemex_agent row.
            For Each drTest In ds.Tables(0).Rows
                cmdInsertProgDemo = "Select * from agent where name = @name and org_agent_site = '" & mGlobal_iSiteCode & "'"
                Dim dascDemo As New SqlDataAdapter(cmdInsertProgDemo, _sqlConnection)
                dascDemo.SelectCommand.Parameters.AddWithValue("@name", UCase(clsUtil.Trim(drTest("User"))))
                Dim dsTmp As New DataSet
                dascDemo.Fill(dsTmp, "ProbeSettings")
                If dsTmp.Tables(0).Rows.Count = 0 Then
                    'insert
                    drNewUser = _dsAgents.Tables("Agents").NewRow
                    sCurrentID = System.Guid.NewGuid.ToString

                    ' The Agents list gets clsUtil.ReplaceApostrophe's result, while the inserted
                    ' name parameter is built from the raw drTest("User") value.
                    sUserName = clsUtil.ReplaceApostrophe(drTest("User"))
                    cmdInsertProgDemo = "Insert into agent (org_agent_site, agent_uuid, agent_db_site, agent_db_id, " & _
                        "agent_type_code, name, gmt_last_updated, last_upd_db_site, last_upd_db_id, rstat_type_code, lc_status) values ('" & _
                        mGlobal_iSiteCode & "', '" & sCurrentID & "', '" &
                            "0000000000000000" & "', 1, 3," & " @name,'" & sCurrentTime & "', '" & mGlobal_iSiteCode & "', " & mGlobal_iDbId & ", 1, 2)"
                    Using cmd As New SqlCommand(cmdInsertProgDemo, _sqlConnection)
                        cmd.Parameters.AddWithValue("@name", UCase(clsUtil.Trim(drTest("User"))))
                        ExecuteParameterizedNonQuery(cmd)
                    End Using

                    cmdInsertProgDemo = ""
                    cmdInsertProgParticip = ""
                    iCount += 1

                    ' add user to agent list
                    drNewUser("org_agent_site") = mGlobal_iSiteCode
                    drNewUser("agent_uuid") = sCurrentID
                    drNewUser("agent_name") = sUserName
                    _dsAgents.Tables("Agents").Rows.Add(drNewUser)
                Else
                    ' When an agent is found, only the first matching row's lc_status is set to 0,
                    ' and nothing is added to the Agents list.
                    cmdInsertProgDemo = "Update agent set lc_status = 0 where agent_uuid = '" & _
                            dsTmp.Tables(0).Rows(0).Item("agent_uuid").ToString() & "' " & vbCrLf
                    clsUtil.ExecuteNonQuery(_sqlConnection, cmdInsertProgDemo)
                End If
                dsTmp.Dispose()
            Next
            ' This fixed system agent row is always built, but runs only when _fillRefTbl is set,
            ' with no lookup first. It uses type code 3 and the name 'System', unlike the SYSTEM
            ' row that InsertAdminUser writes.
            Dim mySystemGuid As Guid = Guid.Empty
            cmdInsertProgDemo = "Insert into agent (org_agent_site, agent_uuid, agent_db_site, agent_db_id, " & _
                  "agent_type_code, name, gmt_last_updated, last_upd_db_site, last_upd_db_id, rstat_type_code, " & _
                  "lc_status) values ('000003F0066FD34F', '" & mySystemGuid.ToString & "', '0000000000000000', 1, 3,'System','" & _
                  sCurrentTime & "', '" & mGlobal_iSiteCode & "', " & mGlobal_iDbId & ", 1, 0)"
            If _fillRefTbl Then
                clsUtil.ExecuteNonQuery(_sqlConnection, cmdInsertProgDemo)
                cmdInsertProgDemo = ""
                cmdInsertProgParticip = ""
            End If


            ' True means every user in both loops was processed. No transaction is used, so on an
            ' exception the rows already inserted stay in place.
            Return True

        Catch exc As Exception
            ' The result is set through the function name, and the log records the last SQL text
            ' built, which may be empty if the failure came between statements.
            InsertUsers = False
            PrintLine(ifilenum, Now & vbCrLf _
                  & "Error Occurred In Function InsertUsers: " & Err.Description & vbCrLf _
                  & "Number: " & Err.Number & vbCrLf _
                  & "Source: " & Err.Source & vbCrLf _
                  & "cmdInsertUser: " & cmdInsertProgDemo & vbCrLf)
        End Try

    End Function

#End Region

End Class
