Imports System.Xml
Imports System.Data.SqlClient
Imports BELMEMEXAgents
Imports FoundationSimple
Imports belmemex.util
Imports PDL.clsDBAgentQrys
Imports System.Environment
Imports System.Threading
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Data.SqlTypes

Namespace PDL
Partial Public Class clsPDSProcess

#Region "WEB Services"

    Public Function validateUserRequest(ByVal connection_string As String,
                                                ByVal session_id As String,
                                                ByVal incoming_token As String,
                                                ByVal enable_token_timeout As Boolean,
                                                ByVal allotted_token_gmt_time_span As String,
                                                ByRef return_agent_org_site As String,
                                                ByRef return_agent_uuid As String,
                                                ByRef return_agent_name As String, ByRef return_aes_client_key As String, ByRef return_aes_server_key As String) As Integer

        Dim my_command As SqlCommand = New SqlCommand
        Dim my_adapter As SqlDataAdapter = New SqlDataAdapter
        Dim my_connection As New SqlConnection
        Dim my_query As String = ""
        Dim ds_agent_info As New DataSet
        Dim ds_agents As New DataSet
        Dim return_value As Integer = 0

        Try

            return_agent_org_site = ""

            return_agent_uuid = ""

            return_agent_name = ""

            return_aes_client_key = ""

            my_query = "select agent_info.*,'' as agent_name from agent_info " &
                " WHERE (instance = @session_id and profile_image=@incoming_token)"

            my_connection = General.initializeConnection(connection_string)


            my_command.CommandText = my_query
            my_command.Parameters.AddWithValue("@session_id", If(session_id, ""))
            my_command.Parameters.AddWithValue("@incoming_token", If(incoming_token, ""))

            my_command.Connection = my_connection

            my_adapter.SelectCommand = my_command

            my_adapter.Fill(ds_agent_info, "agent_info")

            If ds_agent_info.Tables(0).Rows.Count > 0 Then
                my_query = "select agent.name as agent_name from agent where agent_uuid=@agent_uuid"
                If Not (ds_agent_info.Tables(0).Rows(0).Item("logon_mode") Is DBNull.Value) Then
                    If (ds_agent_info.Tables(0).Rows(0).Item("logon_mode").ToString.Trim = 8) Then
                        my_query = "select eac_agent.user_tag_ident as agent_name from eac_agent where eac_uuid=@agent_uuid"
                    End If
                End If
                my_command.Parameters.AddWithValue("@agent_uuid", ds_agent_info.Tables(0).Rows(0).Item("agent_uuid").ToString.Trim)
                my_command.CommandText = my_query

                my_command.Connection = my_connection

                my_adapter.SelectCommand = my_command

                my_adapter.Fill(ds_agents, "agent")

                return_value = 1

                return_agent_uuid = ds_agent_info.Tables(0).Rows(0).Item("agent_uuid").ToString

                If ds_agents.Tables(0).Rows.Count > 0 Then
                    If Not ds_agents.Tables(0).Rows(0).Item("agent_name") Is DBNull.Value Then
                        return_agent_name = ds_agents.Tables(0).Rows(0).Item("agent_name")
                    End If
                End If

                If ds_agent_info.Tables(0).Columns.Contains("payload") Then
                    If Not ds_agent_info.Tables(0).Rows(0).Item("payload") Is DBNull.Value Then
                        return_aes_client_key = ds_agent_info.Tables(0).Rows(0).Item("payload")
                    End If
                End If

                If ds_agent_info.Tables(0).Columns.Contains("db_payload") Then
                    If Not ds_agent_info.Tables(0).Rows(0).Item("db_payload") Is DBNull.Value Then
                        return_aes_server_key = ds_agent_info.Tables(0).Rows(0).Item("db_payload")
                    End If
                End If

                If ds_agent_info.Tables(0).Rows(0).Item("logon_mode") = AppMode.belmemex And enable_token_timeout Then

                    Dim my_dummy As New DataSet
                    Dim datetime_diff_value As Long
                    Dim datetime_now As Date

                    my_dummy = getDBServerTime(connection_string)
                    datetime_now = my_dummy.Tables(0).Rows(0).Item("now_datetime")
                    Dim datetime_now_val = General.convertTestDateTimeStandardFormat(datetime_now)

                    Dim datetime_compare_val = ds_agent_info.Tables(0).Rows(0).Item("gmt_profile_expire")

                    datetime_diff_value = Math.Abs(DateDiff(DateInterval.Second, CDate(datetime_now_val), CDate(datetime_compare_val)))

                    If datetime_diff_value > allotted_token_gmt_time_span Then
                        return_value = -1
                    Else
                        return_value = 1
                    End If

                End If

            End If

        Catch ex As Exception

        Finally
            my_connection.Close()
        End Try


        Return return_value

    End Function

    Public Function updateAgentInfoToken(ByVal connection_string As String, ByVal session_id As String, ByVal old_token As String, ByRef new_token As String, ByVal token_timeout_interval As String, ByVal renew_token As Boolean) As Boolean
        Dim oDataTable As New DataTable
        Dim oConnection As New SqlConnection
        Dim oAdapter As SqlDataAdapter
        Dim oTransaction As SqlTransaction = Nothing
        Dim oCommandBuilder As SqlCommandBuilder
        Dim my_query As String = ""
        Dim return_value As Boolean = False
        Dim additional_param_array(,) As Object = Nothing


        Try

            oConnection = General.initializeConnection(connection_string)
            oTransaction = oConnection.BeginTransaction()

            my_query = "SELECT * FROM agent_info WHERE (instance = @session_id) and (profile_image=@old_token)"

            oAdapter = New SqlDataAdapter(my_query, oConnection)
            oAdapter.SelectCommand.Parameters.AddWithValue("@session_id", If(session_id, ""))
            oAdapter.SelectCommand.Parameters.AddWithValue("@old_token", If(old_token, ""))
            oCommandBuilder = New SqlCommandBuilder(oAdapter)
            oAdapter.SelectCommand.Transaction = oTransaction
            oAdapter.Fill(oDataTable)

            If oDataTable.Rows.Count > 0 Then

                Dim dummy_dataset As New DataSet
                Dim datetime_expire As String
                Dim datetime_now As Date

                dummy_dataset = getDBServerTime(connection_string)

                If renew_token Then
                    new_token = Random_number()
                Else
                    new_token = old_token
                End If

                datetime_now = dummy_dataset.Tables(0).Rows(0).Item("now_datetime")

                datetime_expire = DateAdd(DateInterval.Second, CDbl(token_timeout_interval), datetime_now)

                datetime_expire = General.convertTestDateTimeStandardFormat(datetime_expire, 0)

                oDataTable.Rows(0).Item("profile_image") = new_token
                oDataTable.Rows(0).Item("gmt_profile_expire") = datetime_expire

                If oAdapter.UpdateCommand Is Nothing Then
                    oAdapter.UpdateCommand = oCommandBuilder.GetUpdateCommand()
                End If

                oAdapter.UpdateCommand.Transaction = oTransaction

                Dim changes_datatable As DataTable = oDataTable.GetChanges()

                If Not General.isValidDatatable(changes_datatable) Then
                    Return True
                End If

                oAdapter.Update(oDataTable)

                oTransaction.Commit()

            End If

            return_value = True

        Catch ex As Exception
            oTransaction.Rollback()
            new_token = -1
            return_value = False
            Throw ex
        Finally
            oConnection.Close()
        End Try


        Return return_value

    End Function


    Public Function validateCCOMRequest(ByVal connection_string As String,
                                                ByVal session_id As String,
                                                ByVal incoming_token As String,
                                                ByVal enable_token_timeout As Boolean,
                                                ByVal allotted_token_gmt_timespan As String,
                                                ByRef agent_org_site As String,
                                                ByRef agent_uuid As String,
                                                ByRef agent_name As String,
                                                ByRef client_aes_key As String, ByRef server_aes_key As String) As Integer

        Dim my_command As SqlCommand = New SqlCommand
        Dim my_adapter As SqlDataAdapter = New SqlDataAdapter
        Dim my_connection As New SqlConnection
        Dim my_query As String = ""
        Dim ds_agent_info As New DataSet
        Dim return_value As Integer = 0

        Try


            agent_uuid = ""

            agent_name = ""

            client_aes_key = ""

            my_query = "select agent_info.*,agent.name as agent_name " &
                " from agent_info  left join agent on agent_info.agent_uuid=agent.agent_uuid " &
                " WHERE (instance = @session_id and ccom_image=@incoming_token)"

            my_connection = General.initializeConnection(connection_string)

            my_command.CommandText = my_query
            my_command.Parameters.AddWithValue("@session_id", If(session_id, ""))
            my_command.Parameters.AddWithValue("@incoming_token", If(incoming_token, ""))

            my_command.Connection = my_connection

            my_adapter.SelectCommand = my_command

            my_adapter.Fill(ds_agent_info, "agent_info")


            If ds_agent_info.Tables(0).Rows.Count > 0 Then
                return_value = 1
                agent_org_site = ds_agent_info.Tables(0).Rows(0).Item("agent_org_site")

                agent_uuid = ds_agent_info.Tables(0).Rows(0).Item("agent_uuid").ToString

                If Not ds_agent_info.Tables(0).Rows(0).Item("agent_name") Is DBNull.Value Then
                    agent_name = ds_agent_info.Tables(0).Rows(0).Item("agent_name")
                End If

                If (ds_agent_info.Tables(0).Rows(0).Item("logon_mode") = AppMode.belmemex Or ds_agent_info.Tables(0).Rows(0).Item("logon_mode") = AppMode.ccom) And enable_token_timeout Then

                    Dim my_dummy As New DataSet
                    Dim datetime_diff_value As Long
                    Dim datetime_now As Date

                    my_dummy = getDBServerTime(connection_string)
                    datetime_now = my_dummy.Tables(0).Rows(0).Item("now_datetime")
                    Dim datetime_now_val = General.convertTestDateTimeStandardFormat(datetime_now)

                    Dim datetime_compare_val = ds_agent_info.Tables(0).Rows(0).Item("gmt_profile_expire")

                    datetime_diff_value = Math.Abs(DateDiff(DateInterval.Second, CDate(datetime_now_val), CDate(datetime_compare_val)))

                    If datetime_diff_value > allotted_token_gmt_timespan Then
                        return_value = -1
                    Else
                        return_value = 1
                    End If

                End If

            End If

        Catch ex As Exception

        Finally

            my_connection.Close()

        End Try

        Return return_value

    End Function

    Public Function updateCCOMInfoToken(ByVal connection_string As String, ByVal session_id As String, ByVal old_token As String, ByRef new_token As String, ByVal token_timeout_interval As String, ByVal renew_token As Boolean) As Boolean
        Dim oDataTable As New DataTable
        Dim oConnection As New SqlConnection
        Dim oAdapter As SqlDataAdapter
        Dim oTransaction As SqlTransaction = Nothing
        Dim oCommandBuilder As SqlCommandBuilder
        Dim my_query As String = ""
        Dim return_value As Boolean = False
        Dim additional_param_array(,) As Object = Nothing
        Try

            oConnection = General.initializeConnection(connection_string)
            oTransaction = oConnection.BeginTransaction()

            my_query = "SELECT * FROM agent_info WHERE (instance = @session_id) and (ccom_image=@old_token)"

            oAdapter = New SqlDataAdapter(my_query, oConnection)
            oAdapter.SelectCommand.Parameters.AddWithValue("@session_id", If(session_id, ""))
            oAdapter.SelectCommand.Parameters.AddWithValue("@old_token", If(old_token, ""))
            oCommandBuilder = New SqlCommandBuilder(oAdapter)
            oAdapter.SelectCommand.Transaction = oTransaction
            oAdapter.Fill(oDataTable)

            If oDataTable.Rows.Count > 0 Then

                Dim dummy_dataset As New DataSet
                Dim datetime_expire As String
                Dim datetime_now As Date

                dummy_dataset = getDBServerTime(connection_string)

                If renew_token Then
                    new_token = Random_number()
                Else
                    new_token = old_token
                End If

                datetime_now = dummy_dataset.Tables(0).Rows(0).Item("now_datetime")

                datetime_expire = DateAdd(DateInterval.Second, CDbl(token_timeout_interval), datetime_now)

                datetime_expire = General.convertTestDateTimeStandardFormat(datetime_expire, 0)

                oDataTable.Rows(0).Item("ccom_image") = new_token
                oDataTable.Rows(0).Item("gmt_profile_expire") = datetime_expire

                If oAdapter.UpdateCommand Is Nothing Then
                    oAdapter.UpdateCommand = oCommandBuilder.GetUpdateCommand()
                End If

                oAdapter.UpdateCommand.Transaction = oTransaction

                Dim changes_datatable As DataTable = oDataTable.GetChanges()

                If Not General.isValidDatatable(changes_datatable) Then
                    Return True
                End If

                oAdapter.Update(oDataTable)

                oTransaction.Commit()

            End If

            return_value = True

        Catch ex As Exception
            oTransaction.Rollback()
            new_token = -1
            return_value = False
            Throw ex
        Finally
            oConnection.Close()
        End Try


        Return return_value

    End Function


    Public Function updateNonCustomerSiteToInactive(ByVal connection_string As String) As Boolean

        Dim oConnection As New SqlConnection

        Dim data_command As SqlCommand

        Dim my_query As String = ""

        Dim return_value As Boolean = False

        Try


            my_query = "UPDATE site SET rstat_type_code= 2 WHERE site.site_code not in ( select segment_on_site.site_code from segment_on_site left join segment on segment_on_site.segment_UUID=segment.segment_UUID where is_virtual=1 ) and not (lc_virtual_sg is null) and rstat_type_code= 1 "

            oConnection = General.initializeConnection(connection_string)

            data_command = New SqlCommand(my_query, oConnection)
            data_command.ExecuteNonQuery()

            return_value = True

        Catch ex As Exception

            return_value = False

            Throw ex

        Finally
            If oConnection.State = ConnectionState.Open Then
                oConnection.Close()
            End If
        End Try


        Return return_value

    End Function

    Public Shared Function Random_number(Optional LONG_MAX As Long = 2000000000) As Long

        Dim my_long As Long = 0
        Dim my_day As Long
        Dim my_time As Long

        Dim my_now As Date = Now()
        Dim my_day_string As String
        Dim my_time_string As String
        Try
            my_now = Now
            my_day_string = my_now.ToString("yyyyMMdd") 'Year & Month & Day
            my_time_string = my_now.ToString("hhmmss")
            my_day = CLng(my_day_string)
            my_time = CLng(my_time_string)

            Dim flip As Long = my_day - my_time
            Dim flop As Long = LONG_MAX - flip
            Dim random_bytes(3) As Byte
            Using random_generator As New System.Security.Cryptography.RNGCryptoServiceProvider()
                random_generator.GetBytes(random_bytes)
            End Using
            my_long = CLng(flop * (BitConverter.ToUInt32(random_bytes, 0) / 4294967296.0) + my_day_string)
        Catch ex As Exception
            my_long = 0
        End Try
        Return my_long

    End Function
#End Region

#Region "Populate Lists"
    Public Function getAgentList(ByVal connection_string As String, ByVal incoming_params(,) As String, ByVal level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet

        Dim my_dataset As New DataSet
        Dim params(,) As Object = Nothing
        Dim my_connection As SqlConnection
        Dim table_row_count As Integer


        Try
            my_connection = Global.belmemex.util.General.initializeConnection(connection_string)

            _clsDBGlobals.GetTableData(my_connection, "db_info", my_dataset, table_row_count, "")
            If CInt(my_dataset.Tables(0).Rows(0)("db_version").ToString.Split(".")(0)) < 1037 Then
                Global.belmemex.util.General.getQueryInfoFromXML("q_belmemex_agent_list_pre_1037", level_2_qry_xml, params)
            Else
                Global.belmemex.util.General.getQueryInfoFromXML("q_belmemex_agent_list", level_2_qry_xml, params)

            End If

            my_dataset = New DataSet

            _clsDBAgent.q_belmemex_agent_list(my_connection, incoming_params, params, my_dataset)

            ' A structure-only request (a template) answers with the empty table.
            Dim structure_only As Boolean = Enumerable.Range(0, incoming_params.GetLength(0)).Any(Function(k) UCase(RTrim(incoming_params(k, 0))) = "STRUCTURE_ONLY" AndAlso incoming_params(k, 1) = "1")
            If Not structure_only AndAlso Not Global.belmemex.util.General.isValidDataset(my_dataset) Then Return Nothing

        Catch ex As Exception
            DisplayError(ex, "Error pdo 9201")
            my_dataset = Nothing
        End Try

        Return my_dataset

    End Function


    Public Function getAgentOnSiteList(ByVal connection_string As String, ByVal incoming_params(,) As String, ByVal level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet

        Dim my_dataset As New DataSet
        Dim params(,) As Object = Nothing
        Dim my_connection As SqlConnection
        Dim table_row_count As Integer


        Try
            my_connection = Global.belmemex.util.General.initializeConnection(connection_string)

            _clsDBGlobals.GetTableData(my_connection, "db_info", my_dataset, table_row_count, "")
            If CInt(my_dataset.Tables(0).Rows(0)("db_version").ToString.Split(".")(0)) < 1037 Then
                Global.belmemex.util.General.getQueryInfoFromXML("q_belmemex_agent_on_site_list_pre_1037", level_2_qry_xml, params)
            Else
                Global.belmemex.util.General.getQueryInfoFromXML("q_belmemex_agent_on_site_list", level_2_qry_xml, params)
            End If

            my_dataset = New DataSet

            _clsDBAgent.q_belmemex_agent_on_site_list(my_connection, incoming_params, params, my_dataset)

            ' A structure-only request (a template) answers with the empty table.
            Dim structure_only As Boolean = Enumerable.Range(0, incoming_params.GetLength(0)).Any(Function(k) UCase(RTrim(incoming_params(k, 0))) = "STRUCTURE_ONLY" AndAlso incoming_params(k, 1) = "1")
            If Not structure_only AndAlso Not Global.belmemex.util.General.isValidDataset(my_dataset) Then Return Nothing

        Catch ex As Exception
            DisplayError(ex, "Error pdo 9246")
            my_dataset = Nothing
        End Try

        Return my_dataset

    End Function


    Public Function getProcessAgentOnGroupList(ByVal connection_string As String, ByVal incoming_params(,) As String, ByVal level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet

        Dim my_dataset As New DataSet
        Dim params(,) As Object = Nothing
        Dim my_connection As SqlConnection
        Dim include_group_list As Boolean = True
        Try
            For incoming_index = 0 To UBound(incoming_params, 1)
                Dim incoming_key As String
                incoming_key = UCase(RTrim(incoming_params(incoming_index, 0)))
                Select Case incoming_key
                    Case "INCLUDE_GROUP_TABLE"
                        If CDbl(incoming_params(incoming_index, 1)) = 0 Then
                            include_group_list = False
                        End If
                        Exit For
                End Select
            Next

            incoming_params = removeParams(incoming_params, "include_group_table")


            my_connection = Global.belmemex.util.General.initializeConnection(connection_string)

            Global.belmemex.util.General.getQueryInfoFromXML("q_belmemex_agent_on_group_no_rights", level_2_qry_xml, params)

            _clsDBAgent.q_belmemex_agent_on_group(my_connection, incoming_params, params, my_dataset)

            If include_group_list Then
                Dim group_id_list = ""
                For Each my_agent_item As DataRow In my_dataset.Tables(0).Rows

                    group_id_list = group_id_list & my_agent_item("agent_group_id").ToString & ","

                Next

                group_id_list = ClsUtil.removeLastComma(group_id_list)
                Dim query_in_param(0, 2) As String
                query_in_param(0, 0) = "agent_group_id_list"
                query_in_param(0, 1) = group_id_list
                query_in_param(0, 2) = AppMode.pdmp
                Dim temp_dataset As New DataSet

                Global.belmemex.util.General.getQueryInfoFromXML("q_belmemex_agent_group_list", level_2_qry_xml, params)
                _clsDBAgent.q_belmemex_agent_group_list(my_connection, query_in_param, params, temp_dataset)

                my_dataset.Merge(temp_dataset)
                temp_dataset.Clear()
            End If

            If Not Global.belmemex.util.General.isValidDataset(my_dataset) Then Return Nothing

        Catch ex As Exception
            DisplayError(ex, "Error pdo 9246")
            my_dataset = Nothing
        End Try

        Return my_dataset

    End Function

#End Region

#Region "Logon"
    Public Function getBelmeMexLogonSiteList(ByVal connection_string As String, ByVal incoming_params(,) As String, ByVal level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet
        Dim dsUsers As New DataSet
        Dim dsSites As New DataSet
        Dim drArrFound() As DataRow
        Dim qryAgentBELMEMEX(,) As Object = Nothing
        Dim incoming_logon_name As String = ""
        Dim incoming_password As String = ""

        'database query parameters
        Dim queryParamsCountOnly(2, 2) As String
        Dim queryParamsAgentNoPwAuth(0, 2) As String

        Dim return_count_only As Boolean = False

        Dim login_method As Integer = 0
        Dim my_connection As SqlConnection

        Dim return_dataset As New DataSet
        Dim table_row_count As Integer
        Dim do_ver_1037 As Boolean = False

        Try
            Dim incoming_index As Integer

            'search params for login name and password
            For incoming_index = 0 To UBound(incoming_params, 1)

                'get incoming key and value
                Dim incoming_key As String = UCase(RTrim(incoming_params(incoming_index, 0)))
                Select Case incoming_key
                    Case "LOGON"
                        incoming_logon_name = incoming_params(incoming_index, 1)
                    Case "PASSWORD"
                        incoming_password = incoming_params(incoming_index, 1)
                    Case "AGENT_LOGIN_METHOD"
                        login_method = incoming_params(incoming_index, 1)
                    Case "COUNT_ONLY"
                        If CDbl(incoming_params(incoming_index, 1)) = 1 Then
                            return_count_only = True
                        End If
                    Case Else

                End Select

            Next

            'open connection
            my_connection = Global.belmemex.util.General.initializeConnection(connection_string)

            queryParamsCountOnly(0, 0) = "count_only"
            queryParamsCountOnly(0, 1) = IIf(return_count_only, "1", "0")
            queryParamsCountOnly(0, 2) = AppMode.pdmp

            queryParamsCountOnly(1, 0) = "rstat_type_code"
            queryParamsCountOnly(1, 1) = "1"
            queryParamsCountOnly(2, 2) = AppMode.pdmp

            Dim db_info_dataset As New DataSet
            _clsDBGlobals.GetTableData(my_connection, "db_info", db_info_dataset, table_row_count, "")
            If CInt(db_info_dataset.Tables(0).Rows(0)("db_version").ToString.Split(".")(0)) < 1037 Then
                do_ver_1037 = True
                Global.belmemex.util.General.getQueryInfoFromXML("q_belmemex_agent_list_pre_1037", level_2_qry_xml, qryAgentBELMEMEX)
            Else
                Global.belmemex.util.General.getQueryInfoFromXML("q_belmemex_agent_list", level_2_qry_xml, qryAgentBELMEMEX)
            End If

            _clsDBAgent.q_belmemex_agent_list(my_connection, queryParamsCountOnly, qryAgentBELMEMEX, dsUsers)

            If Not Global.belmemex.util.General.isValidDataset(dsUsers) Then
                Return Nothing
            Else
                If dsUsers.Tables(0).Rows.Count > 0 Then
                    decryptDataColumn(dsUsers, "password", "")
                    decryptDataColumn(dsUsers, "data_value", "")
                End If

            End If

            Dim logon_filter_string As String = "logon = '" & Replace(incoming_logon_name, "'", "''") & "'"
            If login_method = "2" Then
                Try
                    incoming_logon_name = oAuthClass.GetEMailFromTokenValues(incoming_password)
                    logon_filter_string = "email = '" & Replace(incoming_logon_name, "'", "''") & "'"
                Catch ex As Exception
                End Try
            ElseIf login_method = "3" Then
                logon_filter_string = "email = '" & Replace(incoming_logon_name, "'", "''") & "'"
            End If

            drArrFound = dsUsers.Tables(0).Select(logon_filter_string)

            If drArrFound.Length = 0 Then
                If login_method = "2" Then
                    Return createOAuthErrorDataSet("Login Failed! No user exists with this e-mail")
                Else
                    Return Nothing
                End If
            Else

                'find password
                Dim found_logon As Boolean = False
                For row_idx = 0 To drArrFound.Length - 1

                    Dim pass_logon_password_valid As Boolean = False
                    Select Case login_method
                        Case -1
                            pass_logon_password_valid = True
                        Case 0
                            If Not drArrFound(row_idx).Item("password") Is DBNull.Value Then
                                If drArrFound(row_idx).Item("password") = incoming_password Then
                                    pass_logon_password_valid = True
                                End If
                            Else
                                If incoming_password = "" Then
                                    pass_logon_password_valid = True
                                End If
                            End If
                        Case 1
                            Try
                                Dim split_password() As String = incoming_password.Split(";")
                                pass_logon_password_valid = intetgratedHash_timeBased.verifypassword(incoming_logon_name, split_password(0), split_password(1), split_password(2))
                            Catch ex As Exception
                            End Try

                        Case 2
                            Try
                                Dim tenant_id As String = ""
                                Dim client_id As String = ""
                                Dim client_guid As String = ""
                                Dim client_secret As String = ""
                                Dim call_back As String = ""
                                Dim api_resource_id As String = ""
                                Dim sort_order As Integer = 1
                                loadOAthSettingsFromDBInfo(db_info_dataset, tenant_id, client_id, client_guid, client_secret, call_back, api_resource_id, sort_order)

                                Dim BELMEMEX_Oauth As New oAuthClass(Nothing, tenant_id, call_back, client_guid, client_secret, api_resource_id, "", sort_order, client_id)
                                Dim tsk As Threading.Tasks.Task(Of Boolean) = BELMEMEX_Oauth.ValidateToken(incoming_password)
                                tsk.Wait()
                                pass_logon_password_valid = tsk.Result
                            Catch ex As Exception
                            End Try
                        Case "3"
                            Try
                                pass_logon_password_valid = Global.belmemex.util.timeKeyClass.TimeKeyValidate(incoming_password, incoming_logon_name, 900)
                            Catch ex As Exception
                            End Try
                    End Select

                    If pass_logon_password_valid Then
                        If do_ver_1037 Then
                            queryParamsAgentNoPwAuth(0, 0) = "agent_id"
                            queryParamsAgentNoPwAuth(0, 1) = drArrFound(row_idx).Item("agent_id").ToString
                            queryParamsAgentNoPwAuth(0, 2) = "200"
                            Global.belmemex.util.General.getQueryInfoFromXML("q_belmemex_agent_on_site_list_pre_1037", level_2_qry_xml, qryAgentBELMEMEX)
                        Else
                            queryParamsAgentNoPwAuth(0, 0) = "agent_uuid"
                            queryParamsAgentNoPwAuth(0, 1) = drArrFound(row_idx).Item("agent_uuid").ToString
                            queryParamsAgentNoPwAuth(0, 2) = "200"
                            Global.belmemex.util.General.getQueryInfoFromXML("q_belmemex_agent_on_site_list", level_2_qry_xml, qryAgentBELMEMEX)

                        End If
                        _clsDBAgent.q_belmemex_agent_on_site_list(my_connection, queryParamsAgentNoPwAuth, qryAgentBELMEMEX, dsSites)

                        return_dataset = dsSites
                        found_logon = True
                        Exit For
                    End If
                Next

                If Not found_logon Then
                    If login_method = "2" Then
                        return_dataset = createOAuthErrorDataSet("Login Failed! Could not validate OAuth Token")
                    Else
                        return_dataset = Nothing
                    End If

                End If

            End If

        Catch ex As Exception
            DisplayError(ex, "Error pdo 6706")
            return_dataset = Nothing
        End Try

        Return return_dataset

    End Function

    Private Function createOAuthErrorDataSet(ByVal incoming_string As String) As DataSet
        Dim oauth_error As New DataSet("oauth_error")
        oauth_error.Tables.Add("error_message")
        oauth_error.Tables("error_message").Columns.Add("message")
        Dim oauth_error_message As DataRow
        oauth_error_message = oauth_error.Tables("error_message").NewRow
        oauth_error_message.Item("message") = incoming_string
        oauth_error.Tables("error_message").Rows.Add(oauth_error_message)
        oauth_error.AcceptChanges()
        Return oauth_error

    End Function

#End Region

End Class
End Namespace
