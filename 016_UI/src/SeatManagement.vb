''' <summary>
''' Manages licensed login seats by reading and writing agent-session rows through a late-bound data
''' object supplied at construction. GetSeatConnectionToken compares the seat count against the
''' licence held in the server's XML database info. It then either inserts a new row with a fresh
''' session key or extends the expiry of the caller's existing row. RenewSeat, ReleaseSeat and
''' DeleteExpiredSeats forward to the same object, and seats carry a two-minute expiry that
''' SeatRenewTimerInterval exposes for a caller's timer. EnterpriseCheck uses the same decoded
''' database info to confirm the client's enterprise id matches the server's.
''' </summary>
Public Class SeatManagement
    ' Default session timeout set to 2 minutes.
    Private Const _DEFAULT_TIMEOUT As Integer = 2 * 60 * 1000

    ''' <summary>
    ''' Typed as Object, so every call on it is late-bound and resolved at run time; a member the
    ''' supplied object lacks only fails when that call runs.
    ''' </summary>
    Private _pdo As Object
    ' Constructor
    Public Sub New(ByRef pdo_ref As Object)
        _pdo = pdo_ref
    End Sub

    ''' <summary>
    ''' Returns the session key the caller should use, or an empty string on failure, and reports
    ''' the outcome through return_login_status, which every exit path sets. Each failure path also
    ''' shows the user an error message. The default site_code of "0" is the site code the licence
    ''' count below filters on.
    ''' </summary>
    Public Function GetSeatConnectionToken(ByRef dbc_file As DBCFile, ByVal application_mode As Global.belmemex.util.AppMode, _
                                           ByVal agent_org_site As String, ByVal agent_uuid As String, _
                                           ByRef return_login_status As Boolean, ByVal selected_site As String, _
                                           Optional ByVal site_code as String = "0") As String
        Dim missing_login_status As Boolean = False
        Dim unique_id As String
        Try
            ' Get the database information.
            Dim server_db_info As DataSet = GetDatabaseInfo()

            If Not server_db_info Is Nothing Then
                ' The licence limit comes from the first row of the "seats" table in the decoded
                ' info; a missing table or row throws and ends in the Catch below.
                Dim licensed As Integer = Convert.ToInt32(server_db_info.Tables("seats").Rows(0)("licensed"))
                Dim agent_org As DataSet = _pdo.getAgentInfoList
                ' Counts existing seat rows with site code '0' and a logon mode other than 8, 6 or
                ' 3; this count is what the licence limit is checked against.
                Dim registeredUsers As Integer = agent_org.Tables("q_belmemex_agent_info_list").Select("site_code = '0' and (logon_mode<>8 and logon_mode<>6 and logon_mode<>3) ").Length
                
                Dim search_string As String = String.Format("agent_uuid = '{0}' AND instance = '{1}'", agent_uuid, dbc_file.SessionId)
                ' An existing row for this agent and the session id already held in dbc_file means
                ' the caller is renewing rather than claiming a new seat.
                Dim matching_rows() As DataRow = agent_org.Tables("q_belmemex_agent_info_list").Select(search_string)

                ' Calculate the gmt_logon to be now and seat expire to be +2 mins from now
                Dim now_time As DateTime = _pdo.getDBServerTimeAsString
                ' _DEFAULT_TIMEOUT / 1000 turns 120000 ms into 120 seconds, so a server time of
                ' 10:00:00 gives an expiry of 10:02:00.
                Dim dt_str As String = DateAdd(DateInterval.Second, _DEFAULT_TIMEOUT / 1000, now_time)
                Dim gmt_logon As String = Global.belmemex.util.General.convertTestDateTimeStandardFormat(now_time)
                dt_str = Global.belmemex.util.General.convertTestDateTimeStandardFormat(dt_str)
                If matching_rows.Length = 0 Then
                    ' Example: with licensed = 5 and 4 counted seats, 4 + 1 <= 5 grants a seat;
                    ' with 5 counted, 6 > 5 refuses unless doesApplicationModeTakeASeat returns
                    ' False, which bypasses the licence count.
                    If ((registeredUsers + 1) <= licensed) Or (Not doesApplicationModeTakeASeat(application_mode)) Then
                        ' We believe we can get a seat, assign it now
                        Dim session_key As String = Global.belmemex.util.General.Random_number(2000000000)
                        Dim new_agent_org As New DataSet
                        ' The template supplies an empty table with the seat-row schema and
                        ' replaces the New DataSet created just above.
                        new_agent_org = _pdo.getAgentInfoTemplate
                        ' Update for the correct seat usage by this (agent,session) pair.
                        Dim new_row As DataRow = new_agent_org.Tables("q_belmemex_agent_info_tmp").NewRow
                        new_row.Item("agent_uuid") = agent_uuid
                        ' The new random key becomes the row's instance, which a later call
                        ' matches against dbc_file.SessionId to find this seat.
                        new_row.Item("instance") = session_key
                        new_row.Item("site_code") = site_code
                        new_row.Item("gmt_logon") = gmt_logon
                        new_row.Item("logon_mode") = Integer.Parse(application_mode)
                        new_row.Item("gmt_seat_expire") = dt_str
                        new_row.Item("gmt_last_updated") = gmt_logon
                        new_row.Item("rstat_type_code") = 1 ' Current
                        new_agent_org.Tables("q_belmemex_agent_info_tmp").Rows.Add(new_row)

                        ' Only the template dataset holding this single row is sent for creation,
                        ' scoped to selected_site.
                        _pdo.createAgentInfo(new_agent_org, selected_site)

                        return_login_status = True
                        Return session_key
                    Else
                        ' No available seats
                        MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Login Failed!... No seat available at this time...Please try again later."), Global.belmemex.util.MultiLang.Translate("Login"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        return_login_status = False
                        Return ""
                    End If
                Else
                    ' Simply update gmt_seat_expire and gmt_last_updated fields for this row.
                    matching_rows(0).Item("gmt_seat_expire") = dt_str
                    ' Renewal resets the expiry to two minutes after the current server time; the
                    ' licence count is not consulted because the seat is already held.
                    matching_rows(0).Item("gmt_last_updated") = gmt_logon

                    ' The whole list dataset is passed back, but only the matched row has been
                    ' changed.
                    _pdo.editAgentInfo(agent_org, selected_site)

                    return_login_status = True
                    ' The existing session id is returned unchanged, so the caller keeps its
                    ' current token.
                    Return dbc_file.SessionId
                End If

            Else ' Unable to get Server DB Info, return
                ' GetDatabaseInfo returns Nothing when the stored info is empty or cannot be
                ' parsed as XML.
                MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Unable to gather server info. Please try again."), Global.belmemex.util.MultiLang.Translate("Login Failed"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                return_login_status = False
                Return ""
            End If
        Catch ex As Exception
            ' Any failure in the data calls or in reading the seats table ends here with a logged
            ' error and an empty token.
            Global.belmemex.util.Debug.DisplayError(ex)
            MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Unable to communicate with server. Please try again."), Global.belmemex.util.MultiLang.Translate("Login Failed"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            return_login_status = False
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Returns False for the three modes that log in without occupying a licensed seat, letting
    ''' GetSeatConnectionToken skip the licence limit for them, and True for every other mode.
    ''' </summary>
    Public Function doesApplicationModeTakeASeat(ByVal application_mode As Global.belmemex.util.AppMode) As Boolean
        Try
            If (application_mode = Global.belmemex.util.AppMode.pdacom) Or _
               (application_mode = Global.belmemex.util.AppMode.server_op_setup) Or _
               (application_mode = Global.belmemex.util.AppMode.session_install) Then
                ' pda: Doesn't use a seat
                ' server_op_setup: Doesn't use a seat.. Should login using server login mode
                Return False
            Else
                Return True
            End If
        Catch ex As Exception

        End Try
    End Function

    Public Function ReleaseSeat(ByVal agent_org_site As String, ByVal agent_uuid As String, ByVal logon_token As String) As Boolean
        Try
            Dim agent_info As New DataSet
            agent_info = _pdo.getAgentInfoList("", agent_uuid, logon_token)

            ' Removal is only requested when rows were found; finding none still returns True, so
            ' True means nothing remains to release rather than that a row was deleted.
            If agent_info.Tables(0).Rows.Count > 0 Then
                _pdo.removeagentinfo(agent_info)
            End If

            Return True
        Catch ex As Exception
            Global.belmemex.util.Debug.DisplayError(ex)
            ' False is returned only when the lookup or removal throws.
            Return False
        End Try
    End Function

    Public Function DeleteExpiredSeats(Optional ByVal timeout_interval As Integer = _DEFAULT_TIMEOUT, Optional ByVal logon_type_exception As String = "") As Boolean
        Return _pdo.deleteExpiredSeats(, logon_type_exception)
    End Function

    Public Sub RenewSeat(ByVal agent_org_site As String, ByVal agent_uuid As String, ByVal session_id As String, ByVal logon_mode As String)
        ' Renewal is delegated with the fixed 120000 ms window, the same one written when a seat
        ' is granted.
        _pdo.RenewSeat(agent_org_site, agent_uuid, session_id, _DEFAULT_TIMEOUT, logon_mode)
    End Sub

    ' Returns the number of milliseconds the user has to login before their seat is relinquished.
    Public ReadOnly Property SeatRenewTimerInterval() As Integer
        Get
            ' Matches the expiry window that GetSeatConnectionToken and RenewSeat write for a
            ' seat.
            Return _DEFAULT_TIMEOUT
        End Get
    End Property

    ' This function checks to see if the account is within the users enterprise.
    ' If it isn't the user is immediatly logged out.
    Public Function EnterpriseCheck(ByVal current_enterprise_id As String, ByVal is_new_enterprise As Boolean, ByRef account_manager_obj As Object) As Boolean
        ' Any exception is swallowed by the empty Catch below, and the function then returns
        ' False, the default for a Boolean function that reaches its end without a Return.
        Try
            Dim result As Boolean = False
            Dim dbinfo_data As DataSet = GetDatabaseInfo()
            If dbinfo_data Is Nothing Then
                MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Unable to gather server info. Please try again."), _
                                Global.belmemex.util.MultiLang.Translate("Login Failed"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' No Return follows in this branch, so the function ends and yields False.
                result = False
            Else
                ' Check the enterprise id.
                If dbinfo_data.Tables.Contains("enterprise") = False Then
                    ' Decoded info without an "enterprise" table is treated as no server key
                    ' having been entered.
                    MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Server key has not been entered."),
                                    Global.belmemex.util.MultiLang.Translate("Enterprise Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If

                ' An override id succeeds before any comparison with the server's id, so it passes
                ' even when the two differ.
                If Global.belmemex.util.enterpriseOverride.isIDAEnterpriseOverride(current_enterprise_id) = True Then
                    Return True
                End If

                ' Read from the first row of the table; the comparison below is plain string
                ' equality.
                Dim server_enterprise_id As String = dbinfo_data.Tables("enterprise").Rows(0).Item("id")

                ' Check to see if the enterprise id matches the servers.
                If current_enterprise_id = server_enterprise_id Then
                    ' This is a detection for incomplete exsavior data
                    If server_enterprise_id <> "1008" Then
                        ' Get the enterprise list from the database.
                        Dim site_list As DataSet = _pdo.getSitesList
                        ' For a matching server id other than "1008", both lists are fetched to
                        ' confirm that the enterprise and at least one of its sites exist; id
                        ' "1008" goes straight to success.
                        Dim enterprise_list As DataSet = _pdo.getEnterpriseList

                        ' Fail safe check. Ensure the enterprise exists.
                        If enterprise_list.Tables("enterprise").Select("enterprise_id='" + server_enterprise_id + "'").Length = 0 Then
                            ' A missing enterprise triggers creation through the account manager,
                            ' after which the check still returns True.
                            account_manager_obj.methodinterface("createnewenterprise")
                        Else
                            ' The enterprise exists, check if a site was created.
                            If site_list.Tables("site").Select("enterprise_id='" + server_enterprise_id + "'").Length = 0 Then
                                ' No site for the enterprise account. Force a site creation.
                                account_manager_obj.methodinterface("createSiteWizard")
                                ' After the site wizard is forced, an existing enterprise fails
                                ' the check, while a new enterprise is allowed through.
                                If is_new_enterprise = False Then
                                    Return False ' To catch exceptions product crash
                                End If
                            End If
                        End If
                    End If
                Else
                    ' A mismatched enterprise id fails the check.
                    Return False
                End If

                Return True ' Success.
            End If
        Catch ex As Exception

            ' Swallow this exception.

        End Try

    End Function
    ' Returns the Database Information if available.
    Private Function GetDatabaseInfo() As DataSet
        ' Get databases info
        Dim database_info As DataSet = _pdo.getDBInfo
        ' ReadXml fills this dataset with the tables the callers read, such as "seats" and
        ' "enterprise".
        Dim xmlDataSet As DataSet = New DataSet

        ' The getDBInfo call above sits outside this Try, so an exception from it reaches the
        ' caller instead of becoming Nothing.
        Try    ' Get data out as dataset
            ' Only the first row of the first table is used; an empty data_value yields Nothing
            ' rather than an empty dataset, so callers can test for Nothing.
            If Not database_info.Tables(0).Rows(0).Item("data_value").ToString = "" Then
                Dim memStream As New IO.MemoryStream
                Dim binaryWriter As New IO.BinaryWriter(memStream)
                Dim myMemStreamURA() As Byte
                ' ASCII encoding turns any character outside that range into a question mark
                ' before parsing.
                myMemStreamURA = Text.Encoding.ASCII.GetBytes(database_info.Tables(0).Rows(0).Item("data_value"))
                memStream.Write(myMemStreamURA, 0, myMemStreamURA.Length)
                ' Writing leaves the position at the end; rewinding to 0 lets ReadXml parse from
                ' the start instead of seeing an empty stream.
                memStream.Position = 0
                xmlDataSet.ReadXml(memStream)
            Else    ' No data in database_info.
                xmlDataSet = Nothing
            End If
        Catch ex As Exception
            ' Malformed XML or a missing row or column also yields Nothing.
            xmlDataSet = Nothing
        End Try

        ' Return the result
        Return xmlDataSet

    End Function

    ' Accessor for the pdo object.
    Public ReadOnly Property PDO() As Object
        Get
            ' Returns the same data object that was supplied to the constructor.
            Return _pdo
        End Get
    End Property
End Class
