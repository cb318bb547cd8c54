' Builds SELECT statements over the eac, eac_agent, eam and link tables and runs them, either
' returning a single count or filling a caller's DataSet. Each public query walks the name/value
' rows of sql_parameters and turns control keys such as COUNT_ONLY or STRUCTURE_ONLY into local
' flags. Every other non-empty row becomes an equality condition ending in "and ". The method then
' assembles the column list, FROM clause, WHERE clause and, for most row queries, an ORDER BY.
' Count queries go through the shared _clsDBGlobs helper, while row queries fill a table named
' after the method and return that table's row count. Caller column names pass through
' BracketSqlIdentifier and values through EscapeSqlLiteral before they are put into the text.
Namespace PDL
Partial Public Class clsDBEACQrys
    ''' <summary>
    ''' One helper instance shared by every query method in this part of the class. Its
    ''' BuildSelectColumns supplies the text placed after "Select ", and its GetCountOnly runs the
    ''' count form of each statement.
    ''' </summary>
    Private _clsDBGlobs As New clsDBGlobals

#Region "BELMEMEX New Version Select From SQL Queries "

    ' COMMAND_TYPE   : DBCommand
    ' SQL_TABLE      : eac

    ' ====================================================================================
    Public Function q_belmemex_eac_list(sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional return_dataset As DataSet = Nothing) As Integer
        ' Lists eac rows with their site links, site rows and IP whitelist rows. All three joins
        ' are left joins, so an eac linked to two sites, or one with three whitelist entries,
        ' yields one row per combination. Both the returned row count and the COUNT_ONLY result
        ' therefore count joined rows, not distinct eac records.
        Dim sql_cmd, sql_where_clause As String
        Dim is_count_only As Boolean
        Dim i As Integer
        Dim sql_command As New SqlClient.SqlCommand
        Dim data_ada As New SqlClient.SqlDataAdapter

        sql_where_clause = ""

        ' sql_parameters is read as a two-column array: column 0 holds the key or column name and
        ' column 1 the value. Rows whose value is empty are skipped entirely. In this VB
        ' comparison a Nothing value also counts as empty, so unset rows add neither a flag nor a
        ' condition.
        For i = 0 To UBound(sql_parameters, 1)
            If sql_parameters(i, 1) <> "" Then
                ' Keys are matched after RTrim and UCase, so "site_code  " and "SITE_CODE" take
                ' the same branch.
                Select Case UCase(RTrim(sql_parameters(i, 0)))
                    Case "COUNT_ONLY"
                        ' Only a value equal to 1 turns on count mode; this can be the number or a
                        ' string such as "1" that converts to it. Any other numeric value leaves
                        ' the flag off.
                        If sql_parameters(i, 1) = 1 Then is_count_only = True
                    Case "SITE_CODE"
                        ' The key itself becomes the column name, so this filters
                        ' eac_on_site.[SITE_CODE]. As with every condition, the trailing " and "
                        ' is there for the next condition to follow.
                        sql_where_clause = sql_where_clause & "eac_on_site." & BracketSqlIdentifier(sql_parameters(i, 0)) & " ='" & EscapeSqlLiteral(sql_parameters(i, 1)) & "' and "
                    Case "NOT_LINKED_TO_SITES"
                        ' Any non-empty value triggers this. Through the left join, an eac with no
                        ' eac_on_site row gets a null eac_UUID, so this keeps only eacs that have
                        ' no site link.
                        sql_where_clause = sql_where_clause & "eac_on_site.eac_UUID is null and "
                    Case Else
                        ' Unrecognised keys are taken as eac column names. For example,
                        ' ("user_tag_ident", "A1") adds eac.[user_tag_ident] ='A1' followed by
                        ' and.
                        sql_where_clause = sql_where_clause & "eac." & BracketSqlIdentifier(sql_parameters(i, 0)) & " ='" & EscapeSqlLiteral(sql_parameters(i, 1)) & "' and "
                End Select

            End If
        Next i


        If is_count_only Then
            sql_cmd = "Select count(*) "
        Else
            sql_cmd = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If

        ' The FROM text begins and ends with a space so that it joins cleanly to the select list
        ' before it and to the WHERE or ORDER BY that follows.
        sql_cmd = sql_cmd & " from eac left join eac_on_site on eac.UUID = eac_on_site.eac_UUID left join site on site.site_code = eac_on_site.site_code left join eac_ip_whitelist on eac_ip_whitelist.eac_UUID = eac.UUID "
        If sql_where_clause <> "" Then
            ' The built clause always ends with a trailing "and ", which is why it goes through
            ' ClsUtil.removeLastAndORInString rather than being appended as is. When no filter was
            ' collected, the WHERE keyword is left out and all rows qualify.
            sql_cmd = sql_cmd & " where " & ClsUtil.removeLastAndORInString(sql_where_clause)
        End If

        If is_count_only = True Then
            q_belmemex_eac_list = Me._clsDBGlobs.GetCountOnly(sql_connection, sql_cmd, False, 0L)
        Else
            ' ORDER BY is added only on the row path. With count(*) and no GROUP BY, SQL Server
            ' rejects ordering by a non-aggregated column such as eac_on_site.site_code.
            sql_cmd = sql_cmd & " order by eac_on_site.site_code asc  "

            sql_command.CommandText = sql_cmd
            sql_command.Connection = sql_connection

            data_ada.SelectCommand = sql_command

            ' Fill creates the table named after the method in return_dataset, or adds rows to it
            ' if a table of that name is already there. The adapter opens and closes the
            ' connection itself when it finds it closed.
            data_ada.Fill(return_dataset, "q_belmemex_eac_list")

            ' The result is the row count of the whole named table. A DataSet reused across calls
            ' therefore reports earlier rows as well as the ones just fetched.
            q_belmemex_eac_list = return_dataset.Tables("q_belmemex_eac_list").Rows.Count

        End If

    End Function

    ' COMMAND_TYPE   : DBCommand
    ' SQL_TABLE      : eac_agent

    ' ====================================================================================
    Public Function q_belmemex_eac_last_seen_list(sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional return_dataset As DataSet = Nothing) As Integer
        ' Lists eac agents together with their site and the most recent event message for each
        ' agent.
        Dim sql_cmd, sql_where_clause As String
        Dim is_count_only As Boolean
        Dim i As Integer
        Dim sql_command As New SqlClient.SqlCommand
        Dim data_ada As New SqlClient.SqlDataAdapter

        sql_where_clause = ""

        ' Same parameter walk as q_belmemex_eac_list, except that every key other than COUNT_ONLY
        ' is taken as a column of eac_agent; there are no special filter keys here.
        For i = 0 To UBound(sql_parameters, 1)
            If sql_parameters(i, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(i, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then is_count_only = True
                    Case Else
                        sql_where_clause = sql_where_clause & "eac_agent." & BracketSqlIdentifier(sql_parameters(i, 0)) & " ='" & EscapeSqlLiteral(sql_parameters(i, 1)) & "' and "
                End Select

            End If
        Next i

        If is_count_only Then
            sql_cmd = "Select count(*) "
        Else
            sql_cmd = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If

        ' The derived table takes max(gmt_event) per agent_uuid, and the second event_message join
        ' matches that time back to fetch the latest message row. An agent with no messages keeps
        ' null event columns. Two messages sharing an agent's latest gmt_event give that agent two
        ' rows.
        sql_cmd = sql_cmd & " from eac_agent left join eac_on_site on eac_on_site.eac_UUID=eac_agent.eac_uuid left join site on eac_on_site.site_code=site.site_code left join ( select agent_uuid,max(gmt_event) as last_event_message from event_message group by agent_uuid ) last_event_message on last_event_message.agent_uuid=eac_agent.agent_uuid left join event_message on last_event_message.last_event_message=event_message.gmt_event and last_event_message.agent_uuid=event_message.agent_uuid "
        If sql_where_clause <> "" Then
            sql_cmd = sql_cmd & " where " & ClsUtil.removeLastAndORInString(sql_where_clause)
        End If

        If is_count_only = True Then
            q_belmemex_eac_last_seen_list = Me._clsDBGlobs.GetCountOnly(sql_connection, sql_cmd, False, 0L)
        Else
            ' Rows come back sorted by the agent's user_tag_ident. The count path never reaches
            ' this line, for the same reason as in q_belmemex_eac_list.
            sql_cmd = sql_cmd & " order by eac_agent.user_tag_ident asc  "

            sql_command.CommandText = sql_cmd
            sql_command.Connection = sql_connection

            data_ada.SelectCommand = sql_command

            data_ada.Fill(return_dataset, "q_belmemex_eac_last_seen_list")

            q_belmemex_eac_last_seen_list = return_dataset.Tables("q_belmemex_eac_last_seen_list").Rows.Count

        End If

    End Function

    ' COMMAND_TYPE   : DBCommand
    ' SQL_TABLE      : EAM

    ' ====================================================================================
    Public Function q_belmemex_eam_list(sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional return_dataset As DataSet = Nothing) As Integer
        ' Reads the eam table alone. Because there are no joins, a count here equals the number of
        ' matching eam rows.
        Dim sql_cmd, sql_where_clause As String
        Dim is_count_only As Boolean
        Dim i As Integer
        Dim is_structure_only As Boolean = False
        Dim sql_command As New SqlClient.SqlCommand
        Dim data_ada As New SqlClient.SqlDataAdapter

        sql_where_clause = ""

        For i = 0 To UBound(sql_parameters, 1)
            If sql_parameters(i, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(i, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then is_count_only = True
                    Case "STRUCTURE_ONLY"
                        ' Like COUNT_ONLY, this flag is set only by a value equal to 1.
                        If sql_parameters(i, 1) = 1 Then is_structure_only = True
                    Case "EAM_UUID"
                        ' EAM_UUID maps to the fixed column eam.uuid instead of turning the key
                        ' into a column name.
                        sql_where_clause = sql_where_clause & "eam.uuid = '" & EscapeSqlLiteral(sql_parameters(i, 1)) & "' and "
                    Case Else
                        sql_where_clause = sql_where_clause & "eam." & BracketSqlIdentifier(sql_parameters(i, 0)) & " = '" & EscapeSqlLiteral(sql_parameters(i, 1)) & "' and "
                End Select

            End If
        Next i

        If is_count_only Then
            sql_cmd = "Select count(*) "
        Else
            sql_cmd = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If

        sql_cmd = sql_cmd & " from eam "
        ' "where 1 = 2" matches no row, so Fill still builds the table with the selected columns
        ' but no data. It overrides every filter collected above, and combined with COUNT_ONLY it
        ' yields a count of 0.
        If is_structure_only Then
            sql_cmd = sql_cmd & " where 1 = 2"
        ElseIf sql_where_clause <> "" Then
            sql_cmd = sql_cmd & " where " & ClsUtil.removeLastAndORInString(sql_where_clause)
        End If

        If is_count_only = True Then
            q_belmemex_eam_list = Me._clsDBGlobs.GetCountOnly(sql_connection, sql_cmd, False, 0L)
        Else
            ' Rows are ordered by eam.user_tag_ident on the row path only.
            sql_cmd = sql_cmd & " order by eam.user_tag_ident asc  "

            sql_command.CommandText = sql_cmd
            sql_command.Connection = sql_connection

            data_ada.SelectCommand = sql_command

            data_ada.Fill(return_dataset, "q_belmemex_eam_list")

            q_belmemex_eam_list = return_dataset.Tables("q_belmemex_eam_list").Rows.Count

        End If

    End Function

    ' COMMAND_TYPE   : DBCommand
    ' SQL_TABLE      : EAM

    ' ====================================================================================
    Public Function q_belmemex_eam_on_eac_table(sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional return_dataset As DataSet = Nothing) As Integer
        ' Reads the eam_on_eac link table directly, with no joins. Every key other than the two
        ' flags is treated as one of its columns.
        Dim sql_cmd, sql_where_clause As String
        Dim is_count_only As Boolean
        Dim i As Integer
        Dim is_structure_only As Boolean = False
        Dim sql_command As New SqlClient.SqlCommand
        Dim data_ada As New SqlClient.SqlDataAdapter

        sql_where_clause = ""

        For i = 0 To UBound(sql_parameters, 1)
            If sql_parameters(i, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(i, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then is_count_only = True
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(i, 1) = 1 Then is_structure_only = True
                    Case Else
                        sql_where_clause = sql_where_clause & "eam_on_eac." & BracketSqlIdentifier(sql_parameters(i, 0)) & " ='" & EscapeSqlLiteral(sql_parameters(i, 1)) & "' and "
                End Select

            End If
        Next i

        If is_count_only Then
            sql_cmd = "Select count(*) "
        Else
            sql_cmd = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If

        sql_cmd = sql_cmd & " from eam_on_eac "
        If is_structure_only Then
            ' As in q_belmemex_eam_list, structure mode returns the column layout with no rows and
            ' ignores all filters.
            sql_cmd = sql_cmd & " where 1 = 2"
        ElseIf sql_where_clause <> "" Then
            sql_cmd = sql_cmd & " where " & ClsUtil.removeLastAndORInString(sql_where_clause)
        End If

        If is_count_only = True Then
            q_belmemex_eam_on_eac_table = Me._clsDBGlobs.GetCountOnly(sql_connection, sql_cmd, False, 0L)
        Else

            ' No ORDER BY is appended here, so rows come back in whatever order SQL Server returns
            ' them.
            sql_command.CommandText = sql_cmd
            sql_command.Connection = sql_connection

            data_ada.SelectCommand = sql_command

            data_ada.Fill(return_dataset, "q_belmemex_eam_on_eac_table")

            q_belmemex_eam_on_eac_table = return_dataset.Tables("q_belmemex_eam_on_eac_table").Rows.Count

        End If

    End Function

    ' COMMAND_TYPE   : DBCommand
    ' SQL_TABLE      : EAM

    ' ====================================================================================
    Public Function q_belmemex_eam_on_eac_list(sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional return_dataset As DataSet = Nothing) As Integer
        ' Lists eam_on_eac link rows with their eam and eac records joined in, ordered by the
        ' eam's user_tag_ident.
        Dim sql_cmd, sql_where_clause As String
        Dim is_count_only As Boolean
        Dim i As Integer
        Dim is_structure_only As Boolean = False
        Dim sql_command As New SqlClient.SqlCommand
        Dim data_ada As New SqlClient.SqlDataAdapter

        sql_where_clause = ""

        For i = 0 To UBound(sql_parameters, 1)
            If sql_parameters(i, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(i, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then is_count_only = True
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(i, 1) = 1 Then is_structure_only = True
                    ' EAM_SERIAL and EAC_USER_SERIAL filter on columns of the joined eam and eac
                    ' tables by fixed names. All other keys filter the link table itself.
                    Case "EAM_SERIAL"
                        If sql_parameters(i, 1) <> "" Then
                            sql_where_clause = sql_where_clause & "eam.serial='" & EscapeSqlLiteral(sql_parameters(i, 1)) & "' and "
                        End If
                    Case "EAC_USER_SERIAL"
                        If sql_parameters(i, 1) <> "" Then
                            sql_where_clause = sql_where_clause & "eac.user_serial='" & EscapeSqlLiteral(sql_parameters(i, 1)) & "' and "
                        End If
                    Case Else
                        sql_where_clause = sql_where_clause & "eam_on_eac." & BracketSqlIdentifier(sql_parameters(i, 0)) & " = '" & EscapeSqlLiteral(sql_parameters(i, 1)) & "' and "
                End Select

            End If
        Next i

        If is_count_only Then
            sql_cmd = "Select count(*) "
        Else
            sql_cmd = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If

        ' Both joins are left joins. A filter on eam.serial or eac.user_serial still drops any
        ' link row whose joined record is missing, since a null never equals the given value.
        sql_cmd = sql_cmd & " from eam_on_eac left join eam on eam.UUID = eam_on_eac.eam_UUID left join eac on eac.UUID = eam_on_eac.eac_UUID "
        If is_structure_only Then
            sql_cmd = sql_cmd & " where 1 = 2"
        ElseIf sql_where_clause <> "" Then
            sql_cmd = sql_cmd & " where " & ClsUtil.removeLastAndORInString(sql_where_clause)
        End If

        If is_count_only = True Then
            q_belmemex_eam_on_eac_list = Me._clsDBGlobs.GetCountOnly(sql_connection, sql_cmd, False, 0L)
        Else
            sql_cmd = sql_cmd & " order by eam.user_tag_ident asc  "

            sql_command.CommandText = sql_cmd
            sql_command.Connection = sql_connection

            data_ada.SelectCommand = sql_command

            data_ada.Fill(return_dataset, "q_belmemex_eam_on_eac_list")

            q_belmemex_eam_on_eac_list = return_dataset.Tables("q_belmemex_eam_on_eac_list").Rows.Count

        End If

    End Function

    ' COMMAND_TYPE   : DBCommand
    ' SQL_TABLE      : EAM

    ' ====================================================================================
    Public Function q_belmemex_eam_on_site(sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional return_dataset As DataSet = Nothing) As Integer
        ' Lists eam records through their eac and segment links, with an option to add per-eam
        ' counts.
        Dim sql_cmd, sql_where_clause As String
        Dim is_count_only As Boolean
        Dim i As Integer
        Dim is_structure_only As Boolean = False
        Dim get_attched_count As Boolean = False
        Dim sql_command As New SqlClient.SqlCommand
        Dim data_ada As New SqlClient.SqlDataAdapter

        sql_where_clause = ""

        For i = 0 To UBound(sql_parameters, 1)
            If sql_parameters(i, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(i, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then is_count_only = True
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(i, 1) = 1 Then is_structure_only = True
                    Case "ATTACHED_COUNT"
                        ' ATTACHED_COUNT adds two computed columns on the row path. Under
                        ' COUNT_ONLY it only adds the joins, which do not change the count.
                        If sql_parameters(i, 1) = 1 Then get_attched_count = True
                    Case "SITE_CODE"
                        ' SITE_CODE filters on the site of the eac that the eam is linked to.
                        ' SEGMENT_SITE filters on the site of the eam's segment instead.
                        sql_where_clause = sql_where_clause & "eac_on_site." & BracketSqlIdentifier(sql_parameters(i, 0)) & " = '" & EscapeSqlLiteral(sql_parameters(i, 1)) & "' and "
                    Case "SEGMENT_SITE"
                        sql_where_clause = sql_where_clause & "segment_on_site.site_code = '" & EscapeSqlLiteral(sql_parameters(i, 1)) & "' and "
                    Case "SEGMENT_UUID"
                        ' The key becomes the column, so this compares
                        ' eam_on_segment.[SEGMENT_UUID].
                        sql_where_clause = sql_where_clause & "eam_on_segment." & BracketSqlIdentifier(sql_parameters(i, 0)) & " = '" & EscapeSqlLiteral(sql_parameters(i, 1)) & "' and "
                    Case Else
                        sql_where_clause = sql_where_clause & "eam." & BracketSqlIdentifier(sql_parameters(i, 0)) & " = '" & EscapeSqlLiteral(sql_parameters(i, 1)) & "' and "
                End Select

            End If
        Next i

        If is_count_only Then
            sql_cmd = "Select count(*) "
        Else
            sql_cmd = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
            If get_attched_count Then
                ' These columns follow the caller's list. The C and D aliases exist only because
                ' the matching joins are added under the same flag below.
                sql_cmd = sql_cmd & ", ISNULL(C.cnt,0) as number_of_attached_segments, D.cnt AS serial_count "
            End If
        End If

        ' The join chain goes from eam through its eac link to that eac's site link, and from eam
        ' through its segments to their assets, asset type reference, segment site and channels.
        ' Each one-to-many link multiplies rows; for example, an eam on 2 segments that each carry
        ' 3 channels yields 6 rows.
        sql_cmd = sql_cmd & " from eam left join eam_on_eac on eam_on_eac.eam_UUID=eam.UUID left join eac_on_site on eam_on_eac.eac_UUID = eac_on_site.eac_UUID left join eam_on_segment on eam.UUID=eam_on_segment.eam_UUID left join asset_on_segment on eam_on_segment.segment_uuid=asset_on_segment.segment_uuid left join asset on asset.UUID=asset_on_segment.asset_UUID left join ref_BelmeMex_asset_type on asset.as_db_site=ref_BelmeMex_asset_type.as_db_site and asset.as_db_id=ref_BelmeMex_asset_type.as_db_id and asset.as_type_code=ref_BelmeMex_asset_type.as_type_code left join segment_on_site on eam_on_segment.segment_UUID= segment_on_site.segment_UUID left join channel_on_segment on channel_on_segment.segment_UUID= eam_on_segment.segment_UUID left join channel on channel_on_segment.channel_UUID= channel.UUID "
        If get_attched_count Then
            ' C counts segment links per eam, and D counts eam rows sharing this eam's serial.
            ' Both are grouped on their join key, so they add columns without adding rows. For
            ' example, an eam on 2 segments gets number_of_attached_segments 2, while one with no
            ' segments gets 0 through ISNULL. A serial used by 3 eam rows gives serial_count 3.
            sql_cmd = sql_cmd & "left join (select eam_UUID, count(eam_UUID) as cnt from eam_on_segment group by eam_UUID) C on c.eam_UUID=eam.UUID left join (select serial, count(serial) as cnt from eam group by serial) D ON D.serial = eam.serial "
        End If
        If is_structure_only Then
            sql_cmd = sql_cmd & " where 1 = 2"
        ElseIf sql_where_clause <> "" Then
            sql_cmd = sql_cmd & " where " & ClsUtil.removeLastAndORInString(sql_where_clause)
        End If

        If is_count_only = True Then
            q_belmemex_eam_on_site = Me._clsDBGlobs.GetCountOnly(sql_connection, sql_cmd, False, 0L)
        Else
            ' Only the row path is ordered, which keeps the count statement free of a
            ' non-aggregated ORDER BY column.
            sql_cmd = sql_cmd & " order by eam.user_tag_ident asc  "

            sql_command.CommandText = sql_cmd
            sql_command.Connection = sql_connection

            data_ada.SelectCommand = sql_command

            data_ada.Fill(return_dataset, "q_belmemex_eam_on_site")

            q_belmemex_eam_on_site = return_dataset.Tables("q_belmemex_eam_on_site").Rows.Count

        End If

    End Function

    ' COMMAND_TYPE   : DBCommand
    ' SQL_TABLE      : EAM

    ' ====================================================================================
    Public Function q_belmemex_eam_on_segment(sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional return_dataset As DataSet = Nothing) As Integer
        ' Reads the eam_on_segment link table directly. Every key other than the two flags is one
        ' of its columns.
        Dim sql_cmd, sql_where_clause As String
        Dim is_count_only As Boolean
        Dim i As Integer
        Dim is_structure_only As Boolean = False
        Dim sql_command As New SqlClient.SqlCommand
        Dim data_ada As New SqlClient.SqlDataAdapter

        sql_where_clause = ""

        For i = 0 To UBound(sql_parameters, 1)
            If sql_parameters(i, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(i, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then is_count_only = True
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(i, 1) = 1 Then is_structure_only = True
                    Case Else
                        sql_where_clause = sql_where_clause & "eam_on_segment." & BracketSqlIdentifier(sql_parameters(i, 0)) & " = '" & EscapeSqlLiteral(sql_parameters(i, 1)) & "' and "
                End Select

            End If
        Next i

        If is_count_only Then
            sql_cmd = "Select count(*) "
        Else
            sql_cmd = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If

        sql_cmd = sql_cmd & " from eam_on_segment "
        If is_structure_only Then
            sql_cmd = sql_cmd & " where 1 = 2"
        ElseIf sql_where_clause <> "" Then
            sql_cmd = sql_cmd & " where " & ClsUtil.removeLastAndORInString(sql_where_clause)
        End If

        If is_count_only = True Then
            q_belmemex_eam_on_segment = Me._clsDBGlobs.GetCountOnly(sql_connection, sql_cmd, False, 0L)
        Else

            ' No ORDER BY is added, so row order is not fixed.
            sql_command.CommandText = sql_cmd
            sql_command.Connection = sql_connection

            data_ada.SelectCommand = sql_command

            data_ada.Fill(return_dataset, "q_belmemex_eam_on_segment")

            q_belmemex_eam_on_segment = return_dataset.Tables("q_belmemex_eam_on_segment").Rows.Count

        End If

    End Function

    ' COMMAND_TYPE   : DBCommand
    ' SQL_TABLE      : eac

    ' ====================================================================================
    Public Function q_belmemex_eac(sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional return_dataset As DataSet = Nothing) As Integer
        ' Reads the eac table alone, with the same flag and filter handling as
        ' q_belmemex_eam_list, ordered by eac.user_tag_ident.
        Dim sql_cmd, sql_where_clause As String
        Dim is_count_only As Boolean
        Dim i As Integer
        Dim is_structure_only As Boolean = False
        Dim sql_command As New SqlClient.SqlCommand
        Dim data_ada As New SqlClient.SqlDataAdapter

        sql_where_clause = ""

        For i = 0 To UBound(sql_parameters, 1)
            If sql_parameters(i, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(i, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then is_count_only = True
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(i, 1) = 1 Then is_structure_only = True
                    Case Else
                        sql_where_clause = sql_where_clause & "eac." & BracketSqlIdentifier(sql_parameters(i, 0)) & " ='" & EscapeSqlLiteral(sql_parameters(i, 1)) & "' and "
                End Select

            End If
        Next i

        If is_count_only Then
            sql_cmd = "Select count(*) "
        Else
            sql_cmd = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If

        sql_cmd = sql_cmd & " from eac "
        ' Structure mode takes precedence over any filters, so the caller receives the column
        ' layout of eac with no rows.
        If is_structure_only Then
            sql_cmd = sql_cmd & " where 1 = 2"
        ElseIf sql_where_clause <> "" Then
            sql_cmd = sql_cmd & " where " & ClsUtil.removeLastAndORInString(sql_where_clause)
        End If

        If is_count_only = True Then
            q_belmemex_eac = Me._clsDBGlobs.GetCountOnly(sql_connection, sql_cmd, False, 0L)
        Else
            sql_cmd = sql_cmd & " order by eac.user_tag_ident asc  "

            sql_command.CommandText = sql_cmd
            sql_command.Connection = sql_connection

            data_ada.SelectCommand = sql_command

            data_ada.Fill(return_dataset, "q_belmemex_eac")

            q_belmemex_eac = return_dataset.Tables("q_belmemex_eac").Rows.Count

        End If

    End Function


    ''' <summary>
    ''' Wraps a caller-supplied column name as a SQL Server bracketed identifier. Surrounding spaces
    ''' are trimmed and each "]" is doubled so that it stays inside the brackets; for example, "
    ''' site_code " becomes [site_code] and a]b becomes [a]]b]. Convert.ToString turns Nothing into
    ''' an empty string, which gives [].
    ''' </summary>
    Private Shared Function BracketSqlIdentifier(name As Object) As String
        Return "[" & Convert.ToString(name).Trim().Replace("]", "]]") & "]"
    End Function


#End Region


End Class
End Namespace
