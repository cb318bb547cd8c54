Option Strict Off
Option Explicit On

Imports System.Data.SqlClient


Namespace PDL
Partial Public Class clsDBAssetQrys

	'********************************************************************************************
	'*************************************COMMON QUERIES*****************************************
	'********************************************************************************************
	
	'************************************************************
	' Name: q_belmemex_health_level_type
	' Input: 1. SQL connection
	'           2. Parameter/Value array to be used as the query
	'               filter.  example:  {{"BELMEMEX_ONLY", 1}}
	'           3. Array of desired return values.  example:
	'               {{"lc_state", ""}, {"description", ""}, {"lc_value", ""}}
	'           4. Empty dataset to be filled with the return
	'               values:  Type:  DataSet'
	'
	' Purpose:  Runs a  query of health_level_type records
	'
	' Returns:  Number of rows returned
	'************************************************************
    Public Function q_belmemex_health_level_type(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
		
        Dim sql_string As String
        Dim sql_condition As String = ""
        Dim col_cnt As Integer

        Dim s_command As New SqlCommand
        Dim da As New SqlDataAdapter

        Dim blnpdmaonly As Boolean

        For col_cnt = 0 To UBound(sql_parameters, 1)
            If sql_parameters(col_cnt, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(col_cnt, 0)))
                    Case "BELMEMEX_ONLY"
                        If UCase(RTrim(sql_parameters(col_cnt, 1))) = "1" Then
                            blnpdmaonly = True
                        End If
                    Case Else
                        sql_condition = sql_condition & "health_level_type." & sql_parameters(col_cnt, 0) & "=@p" & col_cnt & " and "
                        s_command.Parameters.AddWithValue("@p" & col_cnt, CStr(sql_parameters(col_cnt, 1)))
                End Select
            End If
        Next

        sql_string = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM " & "health_level_type"

        If blnpdmaonly = True Then
            sql_condition = sql_condition & " lc_color_code is not null"
        End If

        If sql_condition <> "" Then
            sql_string = sql_string & " where " & ClsUtil.removeLastAndORInString(sql_condition)
        End If

        s_command.CommandText = sql_string
        s_command.Connection = sql_connection
        da.SelectCommand = s_command

        da.Fill(return_dataset, "q_belmemex_health_level_type")

        q_belmemex_health_level_type = return_dataset.Tables("q_belmemex_health_level_type").Rows.Count()

    End Function

    '************************************************************
    ' Name: q_belmemex_watch_list
    ' Input: 1. SQL connection
    '           2. Parameter/Value array to be used as the query
    '               filter.  example:  {{"ACTION_GROUP_UUID", actionGroupUUID}}
    '           3. Array of desired return values.  example:
    '               {{"name", ""}, {"description", ""}, {"recipient_type", ""}}
    '           4. Empty dataset to be filled with the return
    '               values:  Type:  DataSet'
    '
    ' Purpose:  Runs a  query of watch lists joined with
    '           their agents.
    '
    ' Returns:  Number of rows returned
    '************************************************************
    Public Function q_belmemex_watch_list(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sql_string As String
        Dim sql_condition As String = ""
        Dim col_cnt As Integer

        Dim s_command As New SqlCommand
        Dim da As New SqlDataAdapter

        Dim blnSummaryOnly As Boolean = False

        For col_cnt = 0 To UBound(sql_parameters, 1)
            If sql_parameters(col_cnt, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(col_cnt, 0)))
                    Case "COUNT_ONLY" 'just a count query, skip this  parameter
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(col_cnt, 1) = 1 Then blnSummaryOnly = True

                    Case Else
                        sql_condition = sql_condition & "BelmeMex_watch_list." & sql_parameters(col_cnt, 0) & "=@p" & col_cnt & " and "
                        s_command.Parameters.AddWithValue("@p" & col_cnt, CStr(sql_parameters(col_cnt, 1)))
                End Select
            End If
        Next

        If blnSummaryOnly Then
            sql_string = "Select * FROM BelmeMex_watch_list where 1 = 2"
        Else
            sql_string = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM BelmeMex_watch_list INNER JOIN BelmeMex_agent ON BelmeMex_watch_list.belmemex_agent_uuid = BelmeMex_agent.agent_uuid "

            If sql_condition <> "" Then
                sql_string = sql_string & " where " & ClsUtil.removeLastAndORInString(sql_condition)
            End If

            sql_string = sql_string & " order by  BelmeMex_agent.logon, BelmeMex_watch_list.name"
        End If

        s_command.CommandText = sql_string
        s_command.Connection = sql_connection
        da.SelectCommand = s_command

        da.Fill(return_dataset, "q_belmemex_watch_list")

        q_belmemex_watch_list = return_dataset.Tables("q_belmemex_watch_list").Rows.Count()

    End Function


    '************************************************************
    ' Name: q_belmemex_watch_list_list 
    ' Input: 1. SQL connection
    '           2. Parameter/Value array to be used as the query
    '               filter.  example:  {{"ACTION_GROUP_UUID", actionGroupUUID}}
    '           3. Array of desired return values.  example:
    '               {{"name", ""}, {"description", ""}, {"recipient_type", ""}}
    '           4. Empty dataset to be filled with the return
    '               values:  Type:  DataSet'
    '
    ' Purpose:  Runs a  query of watch lists joined with
    '           their agents.
    '
    ' Returns:  Number of rows returned
    '************************************************************
    Public Function q_belmemex_watch_list_list(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sql_string As String
        Dim sql_condition As String = ""
        Dim col_cnt As Integer

        Dim s_command As New SqlCommand
        Dim da As New SqlDataAdapter

        For col_cnt = 0 To UBound(sql_parameters, 1)
            If UCase(RTrim(sql_parameters(col_cnt, 0))) <> "COUNT_ONLY" Then
                If sql_parameters(col_cnt, 1) <> "" Then
                    sql_condition = sql_condition & "BelmeMex_watch_list." & sql_parameters(col_cnt, 0) & "=@p" & col_cnt & " and "
                    s_command.Parameters.AddWithValue("@p" & col_cnt, CStr(sql_parameters(col_cnt, 1)))
                End If
            End If
        Next

        sql_string = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM BelmeMex_watch_list INNER JOIN BelmeMex_agent ON BelmeMex_watch_list.belmemex_agent_uuid = BelmeMex_agent.agent_uuid "

        If sql_condition <> "" Then
            sql_string = sql_string & "where " & ClsUtil.removeLastAndORInString(sql_condition)
        End If

        sql_string = sql_string & " order by  BelmeMex_agent.logon, BelmeMex_watch_list.name"

        s_command.CommandText = sql_string
        s_command.Connection = sql_connection
        da.SelectCommand = s_command

        da.Fill(return_dataset, "q_belmemex_watch_list_list")

        q_belmemex_watch_list_list = return_dataset.Tables("q_belmemex_watch_list_list").Rows.Count()

    End Function


    '************************************************************
    ' Name: q_belmemex_as_class_list 
    ' Input: 1. SQL connection
    '           2. Parameter/Value array (not used)
    '           3. Array of desired return values.  example:
    '               {{"belmemex_as_class_name", ""}}
    '           4. Empty dataset to be filled with the return
    '               values:  Type:  DataSet'
    '
    ' Purpose:  Runs a  query of the asset classes.
    '
    ' Returns:  Number of rows returned
    '************************************************************
    Public Function q_belmemex_as_class_list(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sql_string As String

        Dim s_command As New SqlCommand
        Dim da As New SqlDataAdapter


        sql_string = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM ref_belmemex_asset_class order by ref_belmemex_asset_class.belmemex_as_class_name"

        s_command.CommandText = sql_string
        s_command.Connection = sql_connection
        da.SelectCommand = s_command

        da.Fill(return_dataset, "asset_class_list")

        q_belmemex_as_class_list = return_dataset.Tables("asset_class_list").Rows.Count()

    End Function

    Public Function move_asset(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
		Dim s_command As New SqlCommand
		Dim da As New SqlDataAdapter
        Dim sql_trans_asset_on_segment As SqlTransaction = Nothing

        Dim scmd As SqlCommand
		Dim col_cnt As Integer
		Dim from_sql As String
		Dim from_segment_uuid As String = ""
		Dim to_segment_uuid As String = ""
		Dim asset_uuid As String = ""
		Dim kill_date As String = ""
		Dim terminate_time As String = ""
		Dim str_Renamed As String
        Dim isTrack As Boolean
        Dim isNewSession As Boolean

		Dim relative_ord_seq(,) As Object = New Object(1, 2) {}

		Dim from_sql_condition As String = ""
		Dim to_sql_condition As String
        Dim to_segment_condition As String = ""
        Dim asset_condition As String = ""

		Dim relative_order_seq As Integer

        Dim agent_from_site As String = ""

        Dim agent_from As String = ""
        Dim agent_to As String = ""

        Dim relativeOrderSeq As Boolean

        Dim relativeSQLString As String

        Dim relativeOrderArr(,) As Object = New Object(1, 1) {}

        Dim newSessionSeq As Integer
        Dim clsUUid As New clsDBGlobals
        Dim query_values As New Dictionary(Of String, Object)

        isTrack = False
        isNewSession = False

        relativeOrderSeq = False

        Dim current_date As Date = Date.Now
        current_date = current_date.ToUniversalTime

        Dim giCurDateIE As String = current_date.ToString("s")

        For col_cnt = 0 To UBound(sql_parameters, 1)
            If sql_parameters(col_cnt, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(col_cnt, 0)))
                    Case "IS_TRACK"
                        If sql_parameters(col_cnt, 1) = "1" Then
                            isTrack = True
                        End If

                    Case "IS_NEW_SESSION"
                        If sql_parameters(col_cnt, 1) = "1" Then
                            isNewSession = True
                        End If
                    Case "ASSET_ORG_SITE"
                        agent_from_site = sql_parameters(col_cnt, 1)
                    Case "ASSET_UUID"
                        asset_uuid = sql_parameters(col_cnt, 1)
                        from_sql_condition = from_sql_condition & "asset_UUID = @p" & col_cnt & " and "
                        asset_condition = asset_condition & " asset_UUID = @p" & col_cnt & " and "
                        query_values("@p" & col_cnt) = asset_uuid
                    Case "ORG_SEGMENT_SITE"

                    Case "ORG_SEGMENT_UUID"
                        from_segment_uuid = sql_parameters(col_cnt, 1)
                        from_sql_condition = from_sql_condition & "segment_uuid = @p" & col_cnt & " and "
                        query_values("@p" & col_cnt) = from_segment_uuid

                    Case "LC_SESSION_ID"
                        newSessionSeq = sql_parameters(col_cnt, 1)
                        from_sql_condition = from_sql_condition & "lc_session_id = @p" & col_cnt & " and "
                        query_values("@p" & col_cnt) = CStr(sql_parameters(col_cnt, 1))

                    Case "DEST_SEGMENT_SITE"

                    Case "DEST_SEGMENT_UUID"
                        to_segment_uuid = sql_parameters(col_cnt, 1)

                        to_segment_condition = to_segment_condition & "segment_uuid = @p" & col_cnt & " and "
                        query_values("@p" & col_cnt) = to_segment_uuid
                        relativeOrderArr(1, 0) = "segment_uuid"
                        relativeOrderArr(1, 1) = sql_parameters(col_cnt, 1)

                    Case "MOVE_GMT_EVENT"
                        terminate_time = sql_parameters(col_cnt, 1)
                        kill_date = sql_parameters(col_cnt, 1)

                    Case "GMT_INSTALLED"
                        from_sql_condition = from_sql_condition & "gmt_installed = @p" & col_cnt & " and "
                        query_values("@p" & col_cnt) = CStr(sql_parameters(col_cnt, 1))

                    Case "RELATIVE_ORD_SEQ"
                        relative_order_seq = sql_parameters(col_cnt, 1)
                        relativeOrderSeq = True

                    Case "INSTALLED_BY_AGENT_SITE"
                        agent_from = sql_parameters(col_cnt, 1)
                    Case "INSTALLED_BY_AGENT_UUID"
                        agent_to = sql_parameters(col_cnt, 1)

                End Select
            End If
        Next


        Try
            sql_trans_asset_on_segment = sql_connection.BeginTransaction

            If isNewSession = True Then
                newSessionSeq = clsUUid.GenerateRandomNumber(2000000000)

                asset_condition = ClsUtil.removeLastAndORInString(asset_condition)
                asset_condition = "Update asset set lc_active_session_id = " & newSessionSeq & " where " & asset_condition
            End If

            If relativeOrderSeq = False Then
                relative_order_seq = clsUUid.GetNextSequentialKey(sql_connection, relativeOrderArr, "asset_on_segment", "lc_ordering_seq", 2, sql_trans_asset_on_segment, Nothing)
            End If

            query_values("@new_asset_org_site") = agent_from_site
            query_values("@new_asset_uuid") = asset_uuid
            query_values("@new_segment_uuid") = to_segment_uuid
            query_values("@new_gmt_installed") = terminate_time
            query_values("@new_agent_site") = agent_from
            query_values("@new_agent_uuid") = agent_to
            query_values("@gmt_removed") = kill_date
            query_values("@org_segment_uuid") = from_segment_uuid

            str_Renamed = "Insert into asset_on_segment ( asset_org_site, asset_UUID, segment_uuid, gmt_installed, lc_session_id, lc_ordering_seq, lc_status, lc_install_status_id, gmt_last_updated, last_upd_db_site, last_upd_db_id, rstat_type_code, installed_by_agent_site, installed_by_agent_uuid) values (@new_asset_org_site, @new_asset_uuid, @new_segment_uuid, @new_gmt_installed, " & newSessionSeq & ", " & relative_order_seq & ", 1,1,'" & giCurDateIE & "','000003F0066FD34F', 0, 1,@new_agent_site,@new_agent_uuid)" & vbNewLine

            from_sql_condition = ClsUtil.removeLastAndORInString(from_sql_condition)

            from_sql = "Delete from asset_on_segment where " & from_sql_condition
            to_sql_condition = "Update asset_on_segment set gmt_removed = @gmt_removed where " & from_sql_condition

            '*******************get relative ordering sequence of the asset being moved.  this is necessary when trying to redo the sequence of the segment
            '*******************when "moving a single asset to a new segment"
            relativeSQLString = "select * from asset_on_segment where " & ClsUtil.removeLastAndORInString(to_segment_condition) & " order by lc_ordering_seq"

            Dim sqlRSDA As New SqlDataAdapter(relativeSQLString, sql_connection)
            Dim sqlRSCmd As New SqlCommandBuilder(sqlRSDA)
            Dim rstSql As New DataSet

            sqlRSDA.SelectCommand.Transaction = sql_trans_asset_on_segment
            AddQueryValues(sqlRSDA.SelectCommand, query_values)
            sqlRSDA.Fill(rstSql, "asset_on_segment")

            Dim row As DataRow

            Dim i As Integer = 1

            For Each row In rstSql.Tables("asset_on_segment").Rows()

                If row("asset_UUID").ToString = asset_uuid Then
                    row("lc_ordering_seq") = relative_order_seq
                    row("gmt_last_updated") = giCurDateIE
                Else
                    If i = relative_order_seq Then
                        i = i + 1
                        row("lc_ordering_seq") = i
                        row("gmt_last_updated") = giCurDateIE
                        i = i + 1
                    Else
                        row("lc_ordering_seq") = i
                        row("gmt_last_updated") = giCurDateIE
                        i = i + 1
                    End If
                End If


            Next

            sqlRSDA.Update(rstSql, "asset_on_segment")


            If isTrack = True Then
                scmd = New SqlCommand(to_sql_condition, sql_connection)

                scmd.CommandText = to_sql_condition
            Else
                scmd = New SqlCommand(from_sql, sql_connection)
                scmd.CommandText = from_sql
            End If

            scmd.Transaction = sql_trans_asset_on_segment
            AddQueryValues(scmd, query_values)

            scmd.ExecuteNonQuery()

            If isNewSession = True Then
                scmd = New SqlCommand(asset_condition, sql_connection)
                scmd.CommandText = asset_condition
                scmd.Transaction = sql_trans_asset_on_segment
                AddQueryValues(scmd, query_values)

                scmd.ExecuteNonQuery()
            End If


            scmd = New SqlCommand(str_Renamed, sql_connection)
            scmd.CommandText = str_Renamed
            scmd.Transaction = sql_trans_asset_on_segment
            AddQueryValues(scmd, query_values)
            scmd.ExecuteNonQuery()


            relativeSQLString = "select * from asset_on_segment where segment_uuid = @org_segment_uuid order by lc_ordering_seq"

            Dim sqlRSDA1 As New SqlDataAdapter(relativeSQLString, sql_connection)
            Dim sqlRSCmd1 As New SqlCommandBuilder(sqlRSDA1)
            Dim rstSql1 As New DataSet

            sqlRSDA1.SelectCommand.Transaction = sql_trans_asset_on_segment
            AddQueryValues(sqlRSDA1.SelectCommand, query_values)
            sqlRSDA1.Fill(rstSql1, "asset_on_segment")

            Dim row1 As DataRow

            Dim ii As Integer = 1

            For Each row1 In rstSql1.Tables("asset_on_segment").Rows()

                row1("lc_ordering_seq") = ii
                row1("gmt_last_updated") = giCurDateIE
                ii = ii + 1

            Next
            sqlRSDA1.Update(rstSql1, "asset_on_segment")
            sql_trans_asset_on_segment.Commit()

        Catch ex As Exception
            If sql_trans_asset_on_segment IsNot Nothing Then sql_trans_asset_on_segment.Rollback()
            Throw ex
        End Try
	End Function
	
    '************************************************************
    ' Name: reorder asset.  Script to be used when moving an asset that has the "IS TRACK" flag set to an earlier position in the chain.
    '************************************************************
    Public Function reorder_asset(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim col_cnt As Integer

        Dim sql_condition As String = ""
        Dim s_command As New SqlCommand
        Dim da As New SqlDataAdapter

        Dim relative_order_seq As Integer
        Dim relative_ord_seq(,) As Object = New Object(1, 2) {}


        Dim from_sql_condition As String = ""
        Dim asset_uuid As String = ""
        Dim sql As String
        Dim relativeSQLString As String
        Dim sql_trans_asset_on_segment As SqlTransaction = Nothing
        Dim relativeOrderArr(,) As Object = New Object(1, 1) {}
        Dim clsUUid As New clsDBGlobals
        Dim query_values As New Dictionary(Of String, Object)

        Dim current_date As Date = Date.Now
        current_date = current_date.ToUniversalTime

        Dim giCurDateIE As String = current_date.ToString("s")


        For col_cnt = 0 To UBound(sql_parameters, 1)
            If sql_parameters(col_cnt, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(col_cnt, 0)))
                    Case "ASSET_ORG_SITE"

                    Case "ASSET_UUID"
                        sql_condition = sql_condition & "asset_UUID = " & sql_parameters(col_cnt, 1) & " and "
                        asset_uuid = sql_parameters(col_cnt, 1)

                    Case "SEGMENT_SITE"

                    Case "SEGMENT_UUID"
                        sql_condition = sql_condition & "segment_uuid = '" & sql_parameters(col_cnt, 1) & "' and "
                        from_sql_condition = from_sql_condition & "segment_uuid = @p" & col_cnt & " and "
                        query_values("@p" & col_cnt) = CStr(sql_parameters(col_cnt, 1))

                    Case "RELATIVE_ORD_SEQ"
                        relative_order_seq = sql_parameters(col_cnt, 1)
                    Case "GMT_INSTALLED"   'constraint
                        sql_condition = sql_condition & "gmt_installed = '" & sql_parameters(col_cnt, 1) & "' and "

                    Case "LC_SESSION_ID"
                        sql_condition = sql_condition & "lc_session_id = " & sql_parameters(col_cnt, 1) & " and "

                End Select
            End If
        Next

        Try
            sql_trans_asset_on_segment = sql_connection.BeginTransaction

            sql_condition = ClsUtil.removeLastAndORInString(sql_condition)
            sql = "Update asset_on_segment set lc_ordering_seq = " & relative_order_seq & " where " & sql_condition


            '*******************get relative ordering sequence of the asset being moved.  this is necessary when trying to redo the sequence of the segment
            '*******************when "moving a single asset to a new segment"
            relativeSQLString = "select * from asset_on_segment where " & ClsUtil.removeLastAndORInString(from_sql_condition) & " order by lc_ordering_seq"


            Dim sqlRSDA As New SqlDataAdapter(relativeSQLString, sql_connection)
            Dim sqlRSCmd As New SqlCommandBuilder(sqlRSDA)
            Dim rstSql As New DataSet

            sqlRSDA.SelectCommand.Transaction = sql_trans_asset_on_segment
            AddQueryValues(sqlRSDA.SelectCommand, query_values)
            sqlRSDA.Fill(rstSql, "asset_on_segment")

            Dim row As DataRow

            Dim i As Integer = 1

            For Each row In rstSql.Tables("asset_on_segment").Rows()

                If row("asset_UUID").ToString = asset_uuid Then
                    row("lc_ordering_seq") = relative_order_seq
                Else
                    If i = relative_order_seq Then
                        i = i + 1
                        row("lc_ordering_seq") = i
                        i = i + 1
                    Else
                        row("lc_ordering_seq") = i
                        i = i + 1
                    End If
                End If


            Next

            sqlRSDA.Update(rstSql, "asset_on_segment")

            sql_trans_asset_on_segment.Commit()

        Catch ex As Exception

            sql_trans_asset_on_segment.Rollback()

            Throw ex
        End Try

    End Function

    Private Shared Sub AddQueryValues(ByVal command As SqlCommand, ByVal query_values As Dictionary(Of String, Object))
        For Each query_value As KeyValuePair(Of String, Object) In query_values
            command.Parameters.AddWithValue(query_value.Key, query_value.Value)
        Next
    End Sub

End Class
End Namespace
