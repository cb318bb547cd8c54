' Builds and runs SQL Server read queries over the message tables and their reference tables, plus
' two deletes, with one public Function per query. The query methods share one calling shape: a
' SqlConnection, a two-column Object array whose rows are (column name, value) filters, a
' return-column array that BuildSelectColumns turns into the select list, and a DataSet that is
' filled into a named table. Blank filter values generally add no condition. Most non-blank ones
' become conditions joined with ' and ', with the value bound as an @p parameter named after its
' row index, while names such as MIN_GMT_CREATED, COUNT_ONLY or MSG_TYPE_ID trigger special
' handling. The return value is the row count of the filled table, except on count-only paths that
' return the count itself.
Namespace PDL
''' <summary>
''' The only state is the helper instance below. Each method creates its own command and adapter, so
''' the methods do not depend on one another and can be called in any order.
''' </summary>
Public Class clsDBMsgQrys
    ''' <summary>
    ''' Helper created along with this instance. It supplies the select-list text through
    ''' BuildSelectColumns, with an empty string as the second argument, new UUID strings through
    ''' GetUUIDAsString, and count-only execution through GetCountOnly.
    ''' </summary>
    Dim _clsDBGlobs As New clsDBGlobals
    ''' <summary>
    ''' Lists the numeric message data types. The query joins engineering units to nc types on the
    ''' three-part key eu_db_site, eu_db_id and eu_type_code, then to the group mapping, groups,
    ''' types and classes. The fixed condition num_or_chr = 'N' goes in front of the caller's
    ''' filters, and every filter names a column of the msg_group table. Because that fixed
    ''' condition is always present, the text after where has content even when every parameter
    ''' value is blank.
    ''' </summary>
    Public Function q_belmemex_msg_num_tmp(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sWhere_clause As String = ""
        Dim iParameterIdx As Integer
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter

        ' sql_parameters is read as rows of (column name, value). UBound returns the last index of
        ' the first dimension, so a one-row array runs the loop once, with index 0.
        For iParameterIdx = 0 To UBound(sql_parameters)
            ' A blank value leaves its row out. Parameter names use the row index, so skipped rows
            ' leave gaps, such as @p0 and @p2, but names stay unique within the command.
            If sql_parameters(iParameterIdx, 1) <> "" Then
                ' The column name from column 0 is written into the SQL text after the table
                ' prefix, and only the value travels as a parameter. Each condition ends with '
                ' and ' so that conditions can be appended one after another; the trailing
                ' connector is handed on to removeLastAndORInString.
                sWhere_clause = sWhere_clause & "ref_belmemex_msg_group." & sql_parameters(iParameterIdx, 0) & " = @p" & iParameterIdx & " and "
                sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
            End If
        Next
        ' The nested form 'INNER JOIN msg_group INNER JOIN msg_type ON … ON …' joins msg_group to
        ' msg_type first and then attaches that pair to the group mapping by msg_type_id. DISTINCT
        ' removes rows that repeat across the selected columns, which the many-to-many group
        ' mapping can produce.
        sSql = "Select DISTINCT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM eng_unit_type " & _
       "INNER JOIN ref_BelmeMex_msg_nc_type ON eng_unit_type.eu_db_site = ref_BelmeMex_msg_nc_type.eu_db_site AND " & _
       " eng_unit_type.eu_db_id = ref_BelmeMex_msg_nc_type.eu_db_id AND eng_unit_type.eu_type_code = ref_BelmeMex_msg_nc_type.eu_type_code INNER JOIN " & _
       "ref_BelmeMex_grp_msg_nc_type ON ref_BelmeMex_msg_nc_type.belmemex_msg_nc_type_id = ref_BelmeMex_grp_msg_nc_type.belmemex_msg_nc_type_id INNER JOIN " & _
       "ref_BelmeMex_msg_group  INNER JOIN ref_BelmeMex_msg_type ON ref_BelmeMex_msg_group.msg_type_id =ref_BelmeMex_msg_type.msg_type_id  ON ref_BelmeMex_grp_msg_nc_type." & _
       "msg_type_id = ref_BelmeMex_msg_group.msg_type_id INNER JOIN ref_BelmeMex_msg_class ON ref_BelmeMex_msg_group.msg_class_id = ref_BelmeMex_msg_class.msg_class_id where " & _
       ClsUtil.removeLastAndORInString("ref_BelmeMex_msg_nc_type.num_or_chr = 'N' and " & sWhere_clause) & " Order by ref_BelmeMex_msg_group.msg_type_id"


        ' The command and adapter are created for this call only. Fill opens the connection if it
        ' is closed and closes it again afterwards, so the caller may pass the connection in
        ' either state.
        sqlCommand.CommandText = sSql
        sqlCommand.Connection = sql_connection
        sqlAdapter.SelectCommand = sqlCommand
        ' return_dataset is declared Optional but is used directly, so callers must supply a
        ' DataSet. If the DataSet already holds a table with this name, Fill adds the new rows to
        ' that table instead of replacing them.
        sqlAdapter.Fill(return_dataset, "q_belmemex_msg_num_tmp")

        ' The return value is the row count of the named table, which includes rows left there by
        ' earlier calls that used the same DataSet.
        q_belmemex_msg_num_tmp = return_dataset.Tables("q_belmemex_msg_num_tmp").Rows.Count

    End Function
    ''' <summary>
    ''' Character counterpart of the numeric type list. The query restricts nc types to num_or_chr =
    ''' 'C' and fills its own table name; the joins and the filter handling are the same.
    ''' </summary>
    Public Function q_belmemex_msg_chr_tmp(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sWhere_clause As String = ""
        Dim iParameterIdx As Integer
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter

        For iParameterIdx = 0 To UBound(sql_parameters)
            If sql_parameters(iParameterIdx, 1) <> "" Then
                sWhere_clause = sWhere_clause & "ref_belmemex_msg_group." & sql_parameters(iParameterIdx, 0) & " = @p" & iParameterIdx & " and "
                sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
            End If
        Next
        ' As in the numeric variant, the fixed 'C' condition comes before the caller's filters, so
        ' the where clause has content when no filter is set.
        sSql = "Select DISTINCT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM eng_unit_type " & _
       "INNER JOIN ref_BelmeMex_msg_nc_type ON eng_unit_type.eu_db_site = ref_BelmeMex_msg_nc_type.eu_db_site AND eng_unit_type.eu_db_id = " & _
       "ref_BelmeMex_msg_nc_type.eu_db_id AND eng_unit_type.eu_type_code = ref_BelmeMex_msg_nc_type.eu_type_code INNER JOIN " & _
       "ref_BelmeMex_grp_msg_nc_type ON ref_BelmeMex_msg_nc_type.belmemex_msg_nc_type_id = ref_BelmeMex_grp_msg_nc_type.belmemex_msg_nc_type_id INNER JOIN " & _
       "ref_BelmeMex_msg_group      INNER JOIN ref_BelmeMex_msg_type ON ref_BelmeMex_msg_group.msg_type_id = ref_BelmeMex_msg_type.msg_type_id ON ref_BelmeMex_grp_msg_nc_type." & _
       "msg_type_id = ref_BelmeMex_msg_group.msg_type_id INNER JOIN ref_BelmeMex_msg_class ON ref_BelmeMex_msg_group.msg_class_id = ref_BelmeMex_msg_class.msg_class_id where " & _
       ClsUtil.removeLastAndORInString("ref_BelmeMex_msg_nc_type.num_or_chr = 'C' and " & sWhere_clause) & " Order by ref_BelmeMex_msg_group.msg_type_id"


        sqlCommand.CommandText = sSql
        sqlCommand.Connection = sql_connection
        sqlAdapter.SelectCommand = sqlCommand
        sqlAdapter.Fill(return_dataset, "q_belmemex_msg_chr_tmp")

        q_belmemex_msg_chr_tmp = return_dataset.Tables("q_belmemex_msg_chr_tmp").Rows.Count

    End Function
    ''' <summary>
    ''' Produces an empty table shaped like messages. 'where 1 = 2' matches no row, so Fill creates
    ''' the table with the columns the server reports and adds no rows. The caller then has a typed
    ''' table it can add rows to.
    ''' </summary>
    Public Function q_belmemex_msg_tmp(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter

        sSql = "SELECT * from messages where 1 = 2"


        sqlCommand.CommandText = sSql
        sqlCommand.Connection = sql_connection
        sqlAdapter.SelectCommand = sqlCommand
        sqlAdapter.Fill(return_dataset, "q_belmemex_msg_tmp")

        ' Zero, unless the named table already held rows from an earlier fill with the same
        ' DataSet.
        q_belmemex_msg_tmp = return_dataset.Tables("q_belmemex_msg_tmp").Rows.Count


    End Function
    ''' <summary>
    ''' Same empty-schema fill for msg_blob_data. It uses its own table name, so several such shapes
    ''' can sit side by side in one DataSet.
    ''' </summary>
    Public Function q_belmemex_msg_blob_tmp(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter

        sSql = "SELECT * from msg_blob_data where 1 = 2"


        sqlCommand.CommandText = sSql
        sqlCommand.Connection = sql_connection
        sqlAdapter.SelectCommand = sqlCommand
        sqlAdapter.Fill(return_dataset, "q_belmemex_msg_blob_tmp")

        q_belmemex_msg_blob_tmp = return_dataset.Tables("q_belmemex_msg_blob_tmp").Rows.Count


    End Function
    ''' <summary>
    ''' Empty-schema fill for asset_msgs, in a table named after this method.
    ''' </summary>
    Public Function q_belmemex_asset_msg_tmp(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter

        sSql = "SELECT * from asset_msgs where 1 = 2"


        sqlCommand.CommandText = sSql
        sqlCommand.Connection = sql_connection
        sqlAdapter.SelectCommand = sqlCommand
        sqlAdapter.Fill(return_dataset, "q_belmemex_asset_msg_tmp")

        q_belmemex_asset_msg_tmp = return_dataset.Tables("q_belmemex_asset_msg_tmp").Rows.Count


    End Function
    ''' <summary>
    ''' Empty-schema fill for channel_msgs, in a table named after this method.
    ''' </summary>
    Public Function q_belmemex_channel_msg_tmp(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter

        sSql = "SELECT * from channel_msgs where 1 = 2"


        sqlCommand.CommandText = sSql
        sqlCommand.Connection = sql_connection
        sqlAdapter.SelectCommand = sqlCommand
        sqlAdapter.Fill(return_dataset, "q_belmemex_channel_msg_tmp")

        q_belmemex_channel_msg_tmp = return_dataset.Tables("q_belmemex_channel_msg_tmp").Rows.Count


    End Function
    ''' <summary>
    ''' Empty-schema fill for segment_msgs, in a table named after this method.
    ''' </summary>
    Public Function q_belmemex_segment_msg_tmp(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter

        sSql = "SELECT * from segment_msgs where 1 = 2"


        sqlCommand.CommandText = sSql
        sqlCommand.Connection = sql_connection
        sqlAdapter.SelectCommand = sqlCommand
        sqlAdapter.Fill(return_dataset, "q_belmemex_segment_msg_tmp")

        q_belmemex_segment_msg_tmp = return_dataset.Tables("q_belmemex_segment_msg_tmp").Rows.Count


    End Function
    ''' <summary>
    ''' Lists message types together with their groups and classes. A COUNT_ONLY row whose value is
    ''' 1 swaps the select list for count(*). MSG_CLASS_ID filters the class table, and any other
    ''' name filters the msg_type table.
    ''' </summary>
    Public Function q_belmemex_msg_type_list(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sWhere_Clause As String = ""
        Dim iParameterIdx As Integer
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter
        ' False by default. It becomes True only for a COUNT_ONLY row whose value equals 1.
        Dim bCounting_Only As Boolean

        For iParameterIdx = 0 To UBound(sql_parameters)
            If sql_parameters(iParameterIdx, 1) <> "" Then
                ' Names are matched after trimming trailing spaces and upper-casing, but the name
                ' written into the SQL keeps the caller's spelling.
                If UCase(RTrim(sql_parameters(iParameterIdx, 0))) = "COUNT_ONLY" Then
                    ' This is a late-bound comparison with the number 1, so both the text '1' and
                    ' the number 1 match. Text that cannot be converted to a number makes the
                    ' comparison throw.
                    If sql_parameters(iParameterIdx, 1) = 1 Then
                        bCounting_Only = True
                    End If
                ElseIf UCase(RTrim(sql_parameters(iParameterIdx, 0))) = "MSG_CLASS_ID" Then
                    sWhere_Clause = sWhere_Clause & "ref_belmemex_msg_class." & sql_parameters(iParameterIdx, 0) & " = @p" & iParameterIdx & " and "
                    sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
                Else
                    sWhere_Clause = sWhere_Clause & "ref_belmemex_msg_type." & sql_parameters(iParameterIdx, 0) & " = @p" & iParameterIdx & " and "
                    sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
                End If
            End If
        Next
        ' In count mode no ORDER BY is added, because msg_type_id is neither grouped nor
        ' aggregated in a count(*) query. The filled table then holds one row whose first cell is
        ' the count, and the return value is that table's row count.
        If bCounting_Only = True Then
            sSql = "Select count(*)  "
        Else
            sSql = "Select DISTINCT " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If

        ' Class to group on msg_class_id, then group to type on msg_type_id. Because these are
        ' inner joins, a type without a group, or a group without a class, does not appear.
        sSql = sSql & " FROM ref_BelmeMex_msg_class INNER JOIN " & _
           "ref_BelmeMex_msg_group ON ref_BelmeMex_msg_class.msg_class_id = ref_BelmeMex_msg_group.msg_class_id INNER JOIN " & _
           "ref_BelmeMex_msg_type ON ref_BelmeMex_msg_group.msg_type_id = ref_BelmeMex_msg_type.msg_type_id "

        ' The where keyword is added only when some filter was set. With no filters, every joined
        ' row is returned.
        If sWhere_Clause <> "" Then
            sSql = sSql & "where " & ClsUtil.removeLastAndORInString(sWhere_Clause)
        End If
        If bCounting_Only = False Then
            sSql = sSql & " Order by ref_BelmeMex_msg_group.msg_type_id"
        End If

        sqlCommand.CommandText = sSql
        sqlCommand.Connection = sql_connection
        sqlAdapter.SelectCommand = sqlCommand
        sqlAdapter.Fill(return_dataset, "q_belmemex_msg_type_list")

        q_belmemex_msg_type_list = return_dataset.Tables("q_belmemex_msg_type_list").Rows.Count

    End Function

    ''' <summary>
    ''' Lists message classes, filtered by equality on class columns and sorted by description.
    ''' DISTINCT applies to whatever columns return_columns selects.
    ''' </summary>
    Public Function q_belmemex_msg_class_list(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sWhere_Clause As String = ""
        Dim iParameterIdx As Integer
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter

        For iParameterIdx = 0 To UBound(sql_parameters)
            If sql_parameters(iParameterIdx, 1) <> "" Then
                sWhere_Clause = sWhere_Clause & "ref_belmemex_msg_class." & sql_parameters(iParameterIdx, 0) & " = @p" & iParameterIdx & " and "
                sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
            End If
        Next

        ' A single table, so no join duplicates arise. DISTINCT still collapses rows when the
        ' selected columns are a subset that repeats.
        sSql = "Select DISTINCT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM ref_BelmeMex_msg_class "

        If sWhere_Clause <> "" Then
            sSql = sSql & "where " & ClsUtil.removeLastAndORInString(sWhere_Clause)
        End If
        sSql = sSql & " Order by ref_BelmeMex_msg_class.description"

        sqlCommand.CommandText = sSql
        sqlCommand.Connection = sql_connection
        sqlAdapter.SelectCommand = sqlCommand
        sqlAdapter.Fill(return_dataset, "q_belmemex_msg_class_list")

        q_belmemex_msg_class_list = return_dataset.Tables("q_belmemex_msg_class_list").Rows.Count

    End Function

    ''' <summary>
    ''' Reads messages joined to their class, their type and the two agent tables. The joins are
    ''' INNER, so a message without a matching class, type or agent row is left out. Every non-blank
    ''' filter is an equality on a messages column.
    ''' </summary>
    Public Function q_belmemex_messages(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sWhere_Clause As String = ""
        Dim iParameterIdx As Integer
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter

        For iParameterIdx = 0 To UBound(sql_parameters)
            If sql_parameters(iParameterIdx, 1) <> "" Then
                sWhere_Clause = sWhere_Clause & "messages." & sql_parameters(iParameterIdx, 0) & " = @p" & iParameterIdx & " and "
                sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
            End If
        Next

        ' The where keyword is written unconditionally, so at least one filter value must be
        ' non-blank for the statement to be complete.
        sSql = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM messages " & _
    "INNER JOIN ref_BelmeMex_msg_class ON messages.msg_class_id = ref_BelmeMex_msg_class.msg_class_id INNER JOIN " & _
"ref_BelmeMex_msg_type ON messages.msg_type_id = ref_BelmeMex_msg_type.msg_type_id INNER JOIN " & _
"agent ON messages.agent_uuid = agent.agent_uuid INNER JOIN BelmeMex_agent ON agent.agent_uuid = BelmeMex_agent.agent_uuid where " & _
ClsUtil.removeLastAndORInString(sWhere_Clause)


        sqlCommand.CommandText = sSql
        sqlCommand.Connection = sql_connection
        sqlAdapter.SelectCommand = sqlCommand
        sqlAdapter.Fill(return_dataset, "q_belmemex_messages")

        q_belmemex_messages = return_dataset.Tables("q_belmemex_messages").Rows.Count

    End Function

    Public Function q_belmemex_msg_list(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sWhere_Clause As String = ""
        Dim iParameterIdx As Integer
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter
        For iParameterIdx = 0 To UBound(sql_parameters)
            If sql_parameters(iParameterIdx, 1) <> "" Then
                ' Both range names are tested after trimming and upper-casing, and both map to the
                ' same gmt_created column. Supplying both gives a closed range with inclusive
                ' ends.
                If UCase(RTrim(sql_parameters(iParameterIdx, 0))) = "MIN_GMT_CREATED" Then
                    sWhere_Clause = sWhere_Clause & "messages.gmt_created >= @p" & iParameterIdx & " and "
                    sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
                ElseIf UCase(RTrim(sql_parameters(iParameterIdx, 0))) = "MAX_GMT_CREATED" Then
                    sWhere_Clause = sWhere_Clause & "messages.gmt_created <= @p" & iParameterIdx & " and "
                    sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
                Else
                    sWhere_Clause = sWhere_Clause & "messages." & sql_parameters(iParameterIdx, 0) & " = @p" & iParameterIdx & " and "
                    sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
                End If
            End If
        Next

        sSql = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM messages " & _
    "INNER JOIN ref_BelmeMex_msg_class ON messages.msg_class_id = ref_BelmeMex_msg_class.msg_class_id INNER JOIN " & _
    "ref_BelmeMex_msg_type ON messages.msg_type_id = ref_BelmeMex_msg_type.msg_type_id INNER JOIN " & _
    "agent ON messages.agent_uuid = agent.agent_uuid INNER JOIN BelmeMex_agent ON agent.agent_uuid = BelmeMex_agent.agent_uuid "
        If sWhere_Clause <> "" Then
            sSql = sSql & " where " & ClsUtil.removeLastAndORInString(sWhere_Clause)
        End If

        sqlCommand.CommandText = sSql
        sqlCommand.Connection = sql_connection
        sqlAdapter.SelectCommand = sqlCommand
        sqlAdapter.Fill(return_dataset, "q_belmemex_msg_list")

        q_belmemex_msg_list = return_dataset.Tables("q_belmemex_msg_list").Rows.Count

    End Function


    ''' <summary>
    ''' Loads existing messages chosen by lists of values and gives each row a newly generated UUID
    ''' in a new_uu_id column. Each UUID is checked against rows already tagged and against
    ''' messages.UUID. Each parameter value is a semicolon-separated list that becomes an IN list,
    ''' and the lists for different parameters are joined with ' and '.
    ''' </summary>
    Public Function q_belmemex_existing_msg_list(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim iParameterIdx As Integer
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter

        Dim sParseInputList As String() 'for parsing input values.
        Dim i As Integer
        Dim sWhere_Clause As String = ""

        For iParameterIdx = 0 To UBound(sql_parameters)
            If sql_parameters(iParameterIdx, 1) <> "" Then
                ' Split on ';' yields one piece more than the number of separators. So 'a;b' gives
                ' two pieces, and a trailing ';' gives an empty last piece.
                sParseInputList = (sql_parameters(iParameterIdx, 1).ToString).Split(";")
                If sParseInputList.Length > 0 Then
                    ' The ' and ' goes in front of each new list rather than after it. The
                    ' finished clause therefore has no trailing connector and is used below
                    ' without removeLastAndORInString.
                    If sWhere_Clause <> "" Then sWhere_Clause = sWhere_Clause & " and "
                    sWhere_Clause = sWhere_Clause & "messages." & sql_parameters(iParameterIdx, 0) & " in ("
                    For i = 0 To sParseInputList.Length - 1
                        ' Empty pieces get no parameter, but the comma after the previous piece
                        ' has already been written; removeLastComma is given the text before the
                        ' closing parenthesis for that case. Example: 'a;b;' builds 'messages.col
                        ' in (@p0_0,@p0_1,', which is then closed.
                        If sParseInputList(i) <> "" Then
                            ' Names combine the row index and the piece index, so @p0_1 and @p1_0
                            ' cannot collide.
                            sWhere_Clause = sWhere_Clause & "@p" & iParameterIdx & "_" & i
                            sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx & "_" & i, sParseInputList(i))
                            If i < sParseInputList.Length - 1 Then
                                sWhere_Clause = sWhere_Clause & ","
                            End If
                        End If
                    Next
                    sWhere_Clause = ClsUtil.removeLastComma(sWhere_Clause) & ")"
                End If
            End If
        Next

        sSql = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM messages " & _
        "INNER JOIN ref_BelmeMex_msg_class ON messages.msg_class_id = ref_BelmeMex_msg_class.msg_class_id INNER JOIN " & _
              "ref_BelmeMex_msg_type ON messages.msg_type_id = ref_BelmeMex_msg_type.msg_type_id INNER JOIN " & _
              "agent ON messages.agent_uuid = agent.agent_uuid INNER JOIN BelmeMex_agent ON agent.agent_uuid = BelmeMex_agent.agent_uuid "
        If sWhere_Clause <> "" Then
            sSql = sSql & " where " & sWhere_Clause
        End If

        sqlCommand.CommandText = sSql
        sqlCommand.Connection = sql_connection
        sqlAdapter.SelectCommand = sqlCommand
        sqlAdapter.Fill(return_dataset, "q_belmemex_existing_msg_list")

        ' The logic that follows was added to try to make sure the new uu_id is truly unique, after 30 billion guids created there is a chance of duplicates.
        Dim new_uuid As String = ""
        Dim srch As String = ""
        Dim bTryAgain As Boolean
        Dim ds_check_uuid As New DataSet
        Dim rows_check As DataRow()
        ' Columns.Add with only a name creates a String column. It is added to Tables(0), so the
        ' query's table is expected to be the first in the DataSet. Adding the same column name
        ' again to a reused table throws.
        return_dataset.Tables(0).Columns.Add("new_uu_id")
        If return_dataset.Tables(0).Rows.Count > 0 Then
            For i = 0 To return_dataset.Tables(0).Rows.Count - 1
                ' The loop draws UUIDs until one passes both checks: it is not already assigned to
                ' an earlier row of this table, and it is not present in messages.UUID.
                bTryAgain = True
                Do While bTryAgain = True
                    new_uuid = _clsDBGlobs.GetUUIDAsString()
                    ' DataTable.Select takes a filter expression. The UUID text is placed inside
                    ' single quotes here and in the SQL probe below.
                    rows_check = return_dataset.Tables(0).Select("new_uu_id='" & new_uuid & "'")
                    If rows_check.Length = 0 Then
                        srch = "select UUID from messages where UUID='" & new_uuid & "'"
                        ' The same command object is reused for the probe. The @p parameters from
                        ' the main query stay attached, but the probe text does not refer to them.
                        sqlCommand.CommandText = srch
                        sqlCommand.Connection = sql_connection
                        sqlAdapter.SelectCommand = sqlCommand
                        ' ds_check_uuid is created once, before the row loop, and each probe's
                        ' Fill adds to its 'results' table.
                        sqlAdapter.Fill(ds_check_uuid, "results")
                        If ds_check_uuid.Tables(0).Rows.Count = 0 Then
                            bTryAgain = False
                        End If
                    End If
                Loop

                ' Writing the chosen value into the row also makes it visible to the Select check
                ' for the rows that follow, which keeps the values distinct within the table.
                return_dataset.Tables(0).Rows(i).Item("new_uu_id") = new_uuid
            Next
            ' AcceptChanges marks the edited rows as unchanged, so the new_uu_id values are not
            ' reported as pending modifications if the DataSet is later used for updates.
            return_dataset.AcceptChanges()
        End If

        ' This counts the method-named table, which is the table the UUIDs went into when the
        ' DataSet started empty.
        q_belmemex_existing_msg_list = return_dataset.Tables("q_belmemex_existing_msg_list").Rows.Count

    End Function

    ''' <summary>
    ''' Variant of q_belmemex_existing_msg_list. It adds a new_msg_id column instead of new_uu_id
    ''' but fills the same table name, so a DataSet used for both methods would collect both result
    ''' sets in one table. The IN-list building also differs, as described below.
    ''' </summary>
    Public Function q_belmemex_existing_msg_list_using_msg_id(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim iParameterIdx As Integer
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter

        Dim sParseInputList As String() 'for parsing input values.
        Dim i As Integer
        Dim sWhere_Clause As String = ""

        For iParameterIdx = 0 To UBound(sql_parameters)
            If sql_parameters(iParameterIdx, 1) <> "" Then
                sParseInputList = (sql_parameters(iParameterIdx, 1).ToString).Split(";")
                If sParseInputList.Length > 0 Then
                    ' This line assigns rather than appends, so each non-blank parameter replaces
                    ' the clause and only the last one filters.
                    sWhere_Clause = "messages." & sql_parameters(iParameterIdx, 0) & " in ("
                    For i = 0 To sParseInputList.Length - 1
                        ' Every piece gets a parameter, including empty ones. For example, 'a;'
                        ' produces @p0_0 = 'a' and @p0_1 bound to an empty string.
                        sWhere_Clause = sWhere_Clause & "@p" & iParameterIdx & "_" & i
                        sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx & "_" & i, sParseInputList(i))
                        If i < sParseInputList.Length - 1 Then
                            sWhere_Clause = sWhere_Clause & ","
                        End If
                    Next
                    sWhere_Clause = sWhere_Clause & ")"
                End If
            End If
        Next

        sSql = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM messages " & _
        "INNER JOIN ref_BelmeMex_msg_class ON messages.msg_class_id = ref_BelmeMex_msg_class.msg_class_id INNER JOIN " & _
              "ref_BelmeMex_msg_type ON messages.msg_type_id = ref_BelmeMex_msg_type.msg_type_id INNER JOIN " & _
              "agent ON messages.agent_uuid = agent.agent_uuid INNER JOIN BelmeMex_agent ON agent.agent_uuid = BelmeMex_agent.agent_uuid "
        If sWhere_Clause <> "" Then
            sSql = sSql & " where " & sWhere_Clause
        End If

        sqlCommand.CommandText = sSql
        sqlCommand.Connection = sql_connection
        sqlAdapter.SelectCommand = sqlCommand
        sqlAdapter.Fill(return_dataset, "q_belmemex_existing_msg_list")

        ' The logic that follows was added to try to make sure the new uu_id is truly unique, after 30 billion guids created there is a chance of duplicates.
        Dim new_uuid As String = ""
        Dim srch As String = ""
        Dim bTryAgain As Boolean
        Dim ds_check_uuid As New DataSet
        Dim rows_check As DataRow()
        ' The probe below still checks messages.UUID, so new_msg_id values are kept distinct from
        ' existing message UUIDs and from each other.
        return_dataset.Tables(0).Columns.Add("new_msg_id")
        If return_dataset.Tables(0).Rows.Count > 0 Then
            For i = 0 To return_dataset.Tables(0).Rows.Count - 1
                bTryAgain = True
                Do While bTryAgain = True
                    new_uuid = _clsDBGlobs.GetUUIDAsString()
                    rows_check = return_dataset.Tables(0).Select("new_msg_id='" & new_uuid & "'")
                    If rows_check.Length = 0 Then
                        srch = "select UUID from messages where UUID='" & new_uuid & "'"
                        sqlCommand.CommandText = srch
                        sqlCommand.Connection = sql_connection
                        sqlAdapter.SelectCommand = sqlCommand
                        sqlAdapter.Fill(ds_check_uuid, "results")
                        If ds_check_uuid.Tables(0).Rows.Count = 0 Then
                            bTryAgain = False
                        End If
                    End If
                Loop

                return_dataset.Tables(0).Rows(i).Item("new_msg_id") = new_uuid
            Next
            return_dataset.AcceptChanges()
        End If


        q_belmemex_existing_msg_list_using_msg_id = return_dataset.Tables("q_belmemex_existing_msg_list").Rows.Count

    End Function


    ''' <summary>
    ''' Message query that either uses the filter rows or, when msg_id_gilter_list is non-empty,
    ''' ignores sql_parameters and filters by messages.UUID IN the given text. That text is written
    ''' into the SQL as it stands, so it must be a complete parenthesised list such as
    ''' ('id1','id2'). Because the list parameter comes before return_dataset, positional callers
    ''' must pass it to reach the DataSet argument.
    ''' </summary>
    Public Function q_belmemex_msg(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal msg_id_gilter_list As String = "", Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sWhere_Clause As String = ""
        Dim iParameterIdx As Integer
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter
        If msg_id_gilter_list = "" Then
            For iParameterIdx = 0 To UBound(sql_parameters)
                If sql_parameters(iParameterIdx, 1) <> "" Then
                    ' Select Case on the trimmed, upper-cased name. Only the two range names are
                    ' special here; every other name is an equality on a messages column.
                    Select Case UCase(RTrim(sql_parameters(iParameterIdx, 0)))
                        Case "MIN_GMT_CREATED"
                            sWhere_Clause = sWhere_Clause & "messages.gmt_created >= @p" & iParameterIdx & " and "
                            sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
                        Case "MAX_GMT_CREATED"
                            sWhere_Clause = sWhere_Clause & "messages.gmt_created <= @p" & iParameterIdx & " and "
                            sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
                        Case Else
                            sWhere_Clause = sWhere_Clause & "messages." & sql_parameters(iParameterIdx, 0) & " = @p" & iParameterIdx & " and "
                            sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
                    End Select
                End If
            Next
        Else
            ' The list replaces any filter conditions, so a caller cannot combine a UUID list with
            ' date or column filters in this method.
            sWhere_Clause = " messages.UUID in " & msg_id_gilter_list
        End If

        sSql = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM messages " & _
    "INNER JOIN ref_BelmeMex_msg_class ON messages.msg_class_id = ref_BelmeMex_msg_class.msg_class_id INNER JOIN " & _
    "ref_BelmeMex_msg_type ON messages.msg_type_id = ref_BelmeMex_msg_type.msg_type_id INNER JOIN " & _
    "agent ON messages.agent_uuid = agent.agent_uuid INNER JOIN BelmeMex_agent ON agent.agent_uuid = BelmeMex_agent.agent_uuid "

        If sWhere_Clause <> "" Then
            sSql = sSql & " where " & ClsUtil.removeLastAndORInString(sWhere_Clause)
        End If

        sqlCommand.CommandText = sSql
        sqlCommand.Connection = sql_connection
        sqlAdapter.SelectCommand = sqlCommand
        sqlAdapter.Fill(return_dataset, "q_belmemex_msg")

        q_belmemex_msg = return_dataset.Tables("q_belmemex_msg").Rows.Count

    End Function
    ''' <summary>
    ''' Lists messages linked to assets through asset_msgs, joined with asset type and segment
    ''' placement. segment_on_site is a LEFT join, so assets on segments without a site row still
    ''' appear unless SITE_CODE is filtered. A MSG_TYPE_ID row with a blank value switches on a
    ''' second branch, joined by UNION, that reaches messages through as_schedule instead of
    ''' asset_msgs.
    ''' </summary>
    Public Function q_belmemex_asset_msg_list(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sWhere_Clause_ As String = ""
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter

        ' Handles searching on multiple msg types based on asset com attribute.

        Dim attr_from_as_schedule As Boolean = False
        ' Holds conditions for the as_schedule branch. Only the asset identity filters go here, so
        ' dates, site code and other message filters restrict the first branch alone.
        Dim lsWhere_as_schedule As String = ""
        Dim i_idx As Integer


        Dim sSqlReturnColumns As String

        For i_idx = 0 To UBound(sql_parameters)
            If sql_parameters(i_idx, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(i_idx, 0)))
                    Case "MIN_GMT_CREATED"
                        sWhere_Clause_ = sWhere_Clause_ & "messages.gmt_created >= @p" & i_idx & " and "
                        sqlCommand.Parameters.AddWithValue("@p" & i_idx, sql_parameters(i_idx, 1))
                    Case "MAX_GMT_CREATED"
                        sWhere_Clause_ = sWhere_Clause_ & "messages.gmt_created <= @p" & i_idx & " and "
                        sqlCommand.Parameters.AddWithValue("@p" & i_idx, sql_parameters(i_idx, 1))
                    Case "SITE_CODE"
                        sWhere_Clause_ = sWhere_Clause_ & "segment_on_site.site_code = @p" & i_idx & " and "
                        sqlCommand.Parameters.AddWithValue("@p" & i_idx, sql_parameters(i_idx, 1))
                    ' ASSET_ORG_SITE and ASSET_ID go into both branches, prefixed by asset and by
                    ' as_schedule. Both conditions refer to the same @p parameter, which is added
                    ' to the command once.
                    Case "ASSET_ORG_SITE", "ASSET_ID"
                        sWhere_Clause_ = sWhere_Clause_ & "asset." & sql_parameters(i_idx, 0) & " = @p" & i_idx & " and "
                        lsWhere_as_schedule = lsWhere_as_schedule & "as_schedule." & sql_parameters(i_idx, 0) & " = @p" & i_idx & " and "
                        sqlCommand.Parameters.AddWithValue("@p" & i_idx, sql_parameters(i_idx, 1))
                    ' ASSET_UUID maps to asset.UUID in the first branch but to as_schedule
                    ' followed by the name as given in the second. Example: (ASSET_UUID, x) at row
                    ' 0 gives 'asset.UUID = @p0' and 'as_schedule.ASSET_UUID = @p0'.
                    Case "ASSET_UUID"
                        sWhere_Clause_ = sWhere_Clause_ & "asset.UUID = @p" & i_idx & " and "
                        lsWhere_as_schedule = lsWhere_as_schedule & "as_schedule." & sql_parameters(i_idx, 0) & " = @p" & i_idx & " and "
                        sqlCommand.Parameters.AddWithValue("@p" & i_idx, sql_parameters(i_idx, 1))
                    Case Else
                        sWhere_Clause_ = sWhere_Clause_ & "messages." & sql_parameters(i_idx, 0) & " = @p" & i_idx & " and "
                        sqlCommand.Parameters.AddWithValue("@p" & i_idx, sql_parameters(i_idx, 1))
                End Select
            Else
                ' A blank MSG_TYPE_ID triggers the UNION. A non-blank one goes through Case Else
                ' as a messages filter and does not trigger it. The name is compared with ToUpper
                ' here but without RTrim, so trailing spaces prevent the match.
                If sql_parameters(i_idx, 0).ToString.ToUpper = "MSG_TYPE_ID" Then attr_from_as_schedule = True
            End If
        Next

        ' The select list is built once and reused by both branches. UNION requires the two
        ' branches to return the same number of columns.
        sSqlReturnColumns = _clsDBGlobs.BuildSelectColumns(return_columns, "")
        If sWhere_Clause_ <> "" Then sWhere_Clause_ = ClsUtil.removeLastAndORInString(sWhere_Clause_)
        If lsWhere_as_schedule <> "" Then lsWhere_as_schedule = ClsUtil.removeLastAndORInString(lsWhere_as_schedule)

        sSql = "Select " & sSqlReturnColumns & " FROM asset INNER JOIN " & _
            "asset_msgs ON asset.UUID = asset_msgs.asset_UUID INNER JOIN " & _
            "messages  " & _
            "    INNER JOIN ref_BelmeMex_msg_class ON messages.msg_class_id = ref_BelmeMex_msg_class.msg_class_id  " & _
            "    INNER JOIN ref_BelmeMex_msg_type ON messages.msg_type_id = ref_BelmeMex_msg_type.msg_type_id  " & _
            "    INNER JOIN agent ON messages.agent_uuid = agent.agent_uuid  " & _
            "    INNER JOIN BelmeMex_agent ON agent.agent_uuid = BelmeMex_agent.agent_uuid " & _
            "ON asset_msgs.msg_UUID = messages.UUID  INNER JOIN ref_BelmeMex_asset_type ON asset.as_db_site = ref_BelmeMex_asset_type.as_db_site AND asset.as_db_id = ref_BelmeMex_asset_type.as_db_id And " & _
            "asset.as_type_code = ref_BelmeMex_asset_type.as_type_code INNER JOIN " & _
            "asset_on_segment ON asset.UUID = asset_on_segment.asset_UUID  left join segment_on_site on asset_on_segment.segment_UUID= segment_on_site.segment_UUID "
        ' UNION removes duplicate rows, so a message reached through both asset_msgs and
        ' as_schedule appears once when its selected columns are identical.
        If sWhere_Clause_ <> "" Then sSql = sSql & " where " & ClsUtil.removeLastAndORInString(sWhere_Clause_) & " "
        If attr_from_as_schedule Then
            sSql = sSql & " UNION Select " & sSqlReturnColumns & " FROM asset INNER JOIN as_schedule ON asset.UUID = as_schedule.asset_UUID  " & _
            " INNER JOIN messages" & _
            " INNER JOIN ref_BelmeMex_msg_class ON messages.msg_class_id = ref_BelmeMex_msg_class.msg_class_id  " & _
            " INNER JOIN ref_BelmeMex_msg_type ON messages.msg_type_id = ref_BelmeMex_msg_type.msg_type_id  " & _
            " INNER JOIN agent ON messages.agent_uuid = agent.agent_uuid " & _
            " INNER JOIN BelmeMex_agent ON agent.agent_uuid = BelmeMex_agent.agent_uuid" & _
            " ON as_schedule.msg_UUID = messages.UUID  " & _
            " INNER JOIN ref_BelmeMex_asset_type ON asset.as_db_site = ref_BelmeMex_asset_type.as_db_site AND asset.as_db_id = ref_BelmeMex_asset_type.as_db_id And asset.as_type_code = ref_BelmeMex_asset_type.as_type_code " & _
            " INNER JOIN asset_on_segment ON asset.UUID = asset_on_segment.asset_UUID" & _
            "  left join segment_on_site on asset_on_segment.segment_UUID= segment_on_site.segment_UUID "
            If lsWhere_as_schedule <> "" Then sSql = sSql & " where " & ClsUtil.removeLastAndORInString(lsWhere_as_schedule) & " "
        End If

        sqlCommand.CommandText = sSql
        sqlCommand.Connection = sql_connection
        sqlAdapter.SelectCommand = sqlCommand
        sqlAdapter.Fill(return_dataset, "q_belmemex_asset_msg_list")  ' bypassing the defined return table which is not needed.

        q_belmemex_asset_msg_list = return_dataset.Tables("q_belmemex_asset_msg_list").Rows.Count

    End Function
    ''' <summary>
    ''' Lists messages linked to segments through segment_msgs. SEGMENT_SITE filters
    ''' segment_on_site.site_code, SEGMENT_UUID filters the segment table, MIN_GMT_CREATED and
    ''' MAX_GMT_CREATED bound the creation time, and other names filter messages columns.
    ''' </summary>
    Public Function q_belmemex_segment_msg_list(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sWhere_Clause As String = ""
        Dim iParameterIdx As Integer
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter

        For iParameterIdx = 0 To UBound(sql_parameters)
            If sql_parameters(iParameterIdx, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(iParameterIdx, 0)))
                    Case "MIN_GMT_CREATED"
                        sWhere_Clause = sWhere_Clause & "messages.gmt_created >= @p" & iParameterIdx & " and "
                        sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
                    Case "MAX_GMT_CREATED"
                        sWhere_Clause = sWhere_Clause & "messages.gmt_created <= @p" & iParameterIdx & " and "
                        sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
                    Case "SEGMENT_SITE"
                        sWhere_Clause = sWhere_Clause & "segment_on_site.site_code = @p" & iParameterIdx & " and "  ' logic for site code.
                        sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
                    Case "SEGMENT_UUID"
                        sWhere_Clause = sWhere_Clause & "segment." & sql_parameters(iParameterIdx, 0) & " = @p" & iParameterIdx & " and "
                        sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
                    Case Else
                        sWhere_Clause = sWhere_Clause & "messages." & sql_parameters(iParameterIdx, 0) & " = @p" & iParameterIdx & " and "
                        sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
                End Select
            End If
        Next

        ' vbTab only adds whitespace to the text. messages is joined to its lookup tables first,
        ' and the later 'ON segment_msgs.msg_UUID = messages.UUID' attaches the whole group to
        ' segment_msgs. The LEFT join keeps segments without a site row.
        sSql = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM segment INNER JOIN " & _
            "segment_msgs ON segment.segment_uuid = segment_msgs.segment_uuid  " & _
            "INNER JOIN messages " & vbTab & "    " & _
            "INNER JOIN ref_BelmeMex_msg_class ON messages.msg_class_id = ref_BelmeMex_msg_class.msg_class_id  " & _
            "    INNER JOIN ref_BelmeMex_msg_type ON messages.msg_type_id = ref_BelmeMex_msg_type.msg_type_id  " & _
            "    INNER JOIN agent ON messages.agent_uuid = agent.agent_uuid  " & _
            "    INNER JOIN BelmeMex_agent ON agent.agent_uuid = BelmeMex_agent.agent_uuid " & _
            "ON segment_msgs.msg_UUID = messages.UUID  " & _
            "left join segment_on_site on segment.segment_UUID = segment_on_site.segment_UUID "
        If sWhere_Clause <> "" Then sSql = sSql & " where " & ClsUtil.removeLastAndORInString(sWhere_Clause) & " "

        sqlCommand.CommandText = sSql
        sqlCommand.Connection = sql_connection
        sqlAdapter.SelectCommand = sqlCommand
        sqlAdapter.Fill(return_dataset, "q_belmemex_segment_msg_list")  ' bypassing the defined return table which is not needed.

        q_belmemex_segment_msg_list = return_dataset.Tables("q_belmemex_segment_msg_list").Rows.Count

    End Function

    ''' <summary>
    ''' For the assets in assets_list_dataset, finds the newest message of each type and returns
    ''' those messages with their lookup data. Three SQL texts are built and passed to the stored
    ''' procedure sp_as_last_msgs: a grouped query giving the latest gmt_created per asset and type,
    ''' an optional latest-per-asset query, and the final select that joins to #display and
    ''' #latest_msgs.
    ''' </summary>
    Public Function q_belmemex_last_as_msg_list_by_asset(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, ByVal assets_list_dataset As DataSet, Optional ByVal return_dataset As DataSet = Nothing, Optional ByVal is_asset_only As Boolean = False) As Integer
        Dim sSql As String
        Dim sWhere_Clause As String = ""
        Dim sAssetWhereClause As String
        Dim iParameterIdx As Integer
        Dim sqlAdapter As New SqlClient.SqlDataAdapter

        Dim bShowMsg As Boolean
        Dim sMsgType As String = ""
        Dim sSelectCommandString As String
        Dim sSelectString As String
        Dim sLatestMsgsSql As String = ""
        Dim iResult As Integer

        ' Filter values are written into the text as quoted literals with single quotes doubled.
        ' The statements travel to the procedure as string values, not through a command that
        ' could carry @p parameters.
        For iParameterIdx = 0 To UBound(sql_parameters)
            If sql_parameters(iParameterIdx, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(iParameterIdx, 0)))
                    Case "MIN_GMT_CREATED"
                        sWhere_Clause = sWhere_Clause & "messages.gmt_created >= '" & Replace(CStr(sql_parameters(iParameterIdx, 1)), "'", "''") & "' and "
                    Case "MAX_GMT_CREATED"
                        sWhere_Clause = sWhere_Clause & "messages.gmt_created <= '" & Replace(CStr(sql_parameters(iParameterIdx, 1)), "'", "''") & "' and "
                    ' BSHOWMSG is assigned through a late-bound conversion to Boolean. Values such
                    ' as True, False or numbers convert; other text throws.
                    Case "BSHOWMSG"
                        bShowMsg = sql_parameters(iParameterIdx, 1)
                    ' MSG_TYPE_ID adds no where condition here. It becomes a HAVING filter on the
                    ' grouped query instead.
                    Case "MSG_TYPE_ID"
                        sMsgType = sql_parameters(iParameterIdx, 1)
                    Case Else
                        sWhere_Clause = sWhere_Clause & "messages." & sql_parameters(iParameterIdx, 0) & " = '" & Replace(CStr(sql_parameters(iParameterIdx, 1)), "'", "''") & "' and "
                End Select
            End If
        Next
        ' The open parenthesis starts an OR group of asset conditions. Because it follows filters
        ' that each end with ' and ', the group is ANDed with them.
        sWhere_Clause = sWhere_Clause & " ("
        sAssetWhereClause = " ("

        sSelectString = _clsDBGlobs.BuildSelectColumns(return_columns, "")

        If bShowMsg Then                                ' for including sorting [data_value] with delivered msg
            sSelectString = sSelectString & ", messages.data_value AS data_value"
        End If

        ' The asset UUID is read from the second column, index 1, of the first table of
        ' assets_list_dataset. Example: assets a and b build ' ((asset.UUID = 'a') or (asset.UUID
        ' = 'b') or ' before the trailing connector is dealt with.
        For iParameterIdx = 0 To assets_list_dataset.Tables(0).Rows.Count - 1
            sAssetWhereClause = sAssetWhereClause & "(asset.UUID = '" & assets_list_dataset.Tables(0).Rows(iParameterIdx).Item(1) & "') or "
            sWhere_Clause = sWhere_Clause & "(asset.UUID = '" & assets_list_dataset.Tables(0).Rows(iParameterIdx).Item(1) & "') or "
        Next
        ' The closing parenthesis completes the group, for example ' ((asset.UUID = 'a') or
        ' (asset.UUID = 'b'))'. At least one asset row is needed for the group to hold a
        ' condition.
        sAssetWhereClause = ClsUtil.removeLastAndORInString(sAssetWhereClause) & ")"

        ' Groups by asset and message type and keeps the newest gmt_created per group, excluding
        ' msg_type_id 8. The aliases asset_UUID and gmt_created match the columns that the final
        ' select joins on through #display.
        sSql = "SELECT asset.asset_org_site as 'asset_org_site', convert(nvarchar(36), asset.UUID) as 'asset_UUID', MAX(messages.gmt_created) as 'gmt_created', messages.msg_type_id as 'msg_type_id' " & _
            "FROM asset INNER JOIN asset_msgs ON asset.UUID = asset_msgs.asset_UUID  " & _
            "INNER JOIN messages ON asset_msgs.msg_UUID= messages.UUID " & _
            " WHERE messages.msg_type_id <> 8 and " & sAssetWhereClause
        sSql = sSql & " GROUP BY asset.UUID, asset.asset_org_site, messages.msg_type_id"

        If sMsgType <> "" Then
            ' CLng converts the value to a whole number before it enters the text, so non-numeric
            ' input throws here. Example: '5' gives ' HAVING(messages.msg_type_id = 5)'.
            sSql = sSql & " HAVING(messages.msg_type_id = " & CLng(sMsgType) & ")"

        End If

        ' In asset-only mode the extra query finds the newest message per asset across all types
        ' and all assets, without the asset list or the type exclusion. Otherwise the @latest_msgs
        ' value stays an empty string.
        If is_asset_only = True Then
            sLatestMsgsSql = "SELECT asset_msgs.asset_org_site, asset_msgs.asset_UUID, MAX(messages.gmt_created) AS 'gmt_created'" & _
                            " FROM asset  INNER JOIN asset_msgs ON asset.UUID = asset_msgs.asset_UUID" & _
                            " INNER JOIN messages ON asset_msgs.msg_UUID = messages.UUID" & _
                            " GROUP BY asset_msgs.asset_org_site, asset_msgs.asset_UUID ORDER BY asset_msgs.asset_UUID"
        End If
        ' ORDER BY is appended after GROUP BY and any HAVING, which is the order SQL requires.
        sSql = sSql & " ORDER BY asset.UUID"
        ' The filter where clause ends with the same asset OR group and its closing parenthesis.
        ' Unlike sAssetWhereClause, it also carries the caller's other filters.
        sWhere_Clause = ClsUtil.removeLastAndORInString(sWhere_Clause) & ")"

        sSelectCommandString = "Select " & sSelectString & _
            " FROM asset INNER JOIN asset_msgs ON asset.UUID = asset_msgs.asset_UUID  " & _
            "INNER JOIN messages      INNER JOIN ref_BelmeMex_msg_class ON messages.msg_class_id = " & _
            "ref_BelmeMex_msg_class.msg_class_id      INNER JOIN ref_BelmeMex_msg_type ON messages.msg_type_id = " & _
            "ref_BelmeMex_msg_type.msg_type_id      INNER JOIN agent ON messages.agent_uuid = agent.agent_uuid       " & _
            "INNER JOIN BelmeMex_agent ON agent.agent_uuid = BelmeMex_agent.agent_uuid ON asset_msgs.msg_UUID = messages.UUID" & _
            "  INNER JOIN ref_BelmeMex_asset_type ON asset.as_db_site = ref_BelmeMex_asset_type.as_db_site AND      " & _
            "asset.as_db_id = ref_BelmeMex_asset_type.as_db_id And asset.as_type_code = ref_BelmeMex_asset_type.as_type_code " & _
            "INNER JOIN asset_on_segment ON asset.UUID = asset_on_segment.asset_UUID " & _
            "INNER JOIN health_level_type ON asset.lc_health_level_id=health_level_type.health_lev_type_code "
        ' Joining on both asset UUID and gmt_created keeps only messages whose creation time
        ' equals the latest time held for that asset in #display, and messages sharing that exact
        ' time all pass. Both temporary tables must exist in the session where this text runs.
        sSelectCommandString = sSelectCommandString & "INNER JOIN #display ON asset_msgs.asset_UUID = #display.asset_UUID " & _
            " AND messages.gmt_created = #display.gmt_created"
        ' In asset-only mode this extra join narrows the result further, to the single newest
        ' timestamp per asset.
        If is_asset_only = True Then
            sSelectCommandString = sSelectCommandString & " INNER JOIN #latest_msgs ON " & _
                "asset_msgs.asset_UUID = #latest_msgs.asset_UUID " & _
                " AND messages.gmt_created = #latest_msgs.gmt_created"
        End If
        If sWhere_Clause <> "" Then
            sSelectCommandString = sSelectCommandString & " where " & sWhere_Clause & " "
        End If
        sSelectCommandString = sSelectCommandString & " order by asset.user_tag_ident"

        ' Separate stored procedure command object.
        Dim fieldValue As String
        ' A separate command is used because this one calls a stored procedure with its own three
        ' parameters.
        Dim sqlCommand_ As SqlClient.SqlCommand
        sqlCommand_ = New SqlClient.SqlCommand
        sqlCommand_.CommandType = CommandType.StoredProcedure
        sqlCommand_.Connection = sql_connection
        sqlCommand_.CommandText = "sp_as_last_msgs"

        ' Each text is declared as varchar(8000), so the length of the conditions, which grows
        ' with the asset list, is bounded by that size.
        sqlCommand_.Parameters.Add("@asset", SqlDbType.VarChar, 8000)
        sqlCommand_.Parameters("@asset").Value = sSql

        sqlCommand_.Parameters.Add("@latest_msgs", SqlDbType.VarChar, 8000)
        sqlCommand_.Parameters("@latest_msgs").Value = sLatestMsgsSql

        sqlCommand_.Parameters.Add("@select_string", SqlDbType.VarChar, 8000)
        sqlCommand_.Parameters("@select_string").Value = sSelectCommandString

        sqlAdapter.SelectCommand = sqlCommand_
        ' Clear empties the rows of every table in the DataSet first, so the returned count covers
        ' only this call's rows.
        return_dataset.Clear()
        Try
            ' The procedure's result is read into a table named sp_as_last_msgs, not into a table
            ' named after this method.
            sqlAdapter.Fill(return_dataset, "sp_as_last_msgs")
            iResult = return_dataset.Tables("sp_as_last_msgs").Rows.Count
            q_belmemex_last_as_msg_list_by_asset = iResult
        Catch ex As Exception
            fieldValue = ex.Message
            Throw
        End Try

    End Function

    Public Function q_belmemex_as_msg_list_by_asset_list(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal assets_list_dataset As DataSet = Nothing, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sWhere_Clause As String = ""
        Dim iParameterIdx As Integer
        Dim sqlAdapter As New SqlClient.SqlDataAdapter

        Dim bShowMsg As Boolean
        Dim sMsgType As String = ""
        Dim sSelectColumns As String ' for including sorting [data_value] with delivered msg
        Dim sqlCommand As New SqlClient.SqlCommand

        For iParameterIdx = 0 To UBound(sql_parameters)
            If sql_parameters(iParameterIdx, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(iParameterIdx, 0)))
                    Case "MIN_GMT_CREATED"
                        sWhere_Clause = sWhere_Clause & "messages.gmt_created >= @p" & iParameterIdx & " and "
                        sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
                    Case "MAX_GMT_CREATED"
                        sWhere_Clause = sWhere_Clause & "messages.gmt_created <= @p" & iParameterIdx & " and "
                        sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
                    Case "BSHOWMSG"
                        ' Late-bound conversion to Boolean. When set, data_value is appended to
                        ' the select list.
                        bShowMsg = sql_parameters(iParameterIdx, 1)
                    Case Else
                        sWhere_Clause = sWhere_Clause & "messages." & sql_parameters(iParameterIdx, 0) & " = @p" & iParameterIdx & " and "
                        sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
                        ' MSG_TYPE_ID is kept as a normal equality filter and is also copied to
                        ' sMsgType.
                        If UCase(RTrim(sql_parameters(iParameterIdx, 0))) = "MSG_TYPE_ID" Then sMsgType = sql_parameters(iParameterIdx, 1)
                End Select
            End If
        Next
        sSelectColumns = _clsDBGlobs.BuildSelectColumns(return_columns, "")
        If bShowMsg Then                                ' for including sorting [data_value] with delivered msg
            sSelectColumns = sSelectColumns & ", messages.data_value AS data_value"
        End If

        ' As in the by_asset method, the asset OR group is appended after the filters, so it is
        ' ANDed with them. An asset table with no rows leaves the group empty.
        sWhere_Clause = sWhere_Clause & " ("

        For iParameterIdx = 0 To assets_list_dataset.Tables(0).Rows.Count - 1
            ' The asset UUID is read from the asset_uuid column by name and written as a quoted
            ' literal, because the list length varies from call to call.
            sWhere_Clause = sWhere_Clause & "(asset.UUID = '" & assets_list_dataset.Tables(0).Rows(iParameterIdx)("asset_uuid").ToString & "') or "
        Next

        sWhere_Clause = ClsUtil.removeLastAndORInString(sWhere_Clause) & ")"

        sSql = "Select " & sSelectColumns & " FROM asset INNER JOIN " & _
        "asset_msgs ON asset.UUID = asset_msgs.asset_UUID INNER JOIN " & _
        "messages INNER JOIN ref_BelmeMex_msg_class ON messages.msg_class_id = ref_BelmeMex_msg_class.msg_class_id INNER JOIN " & _
        "ref_BelmeMex_msg_type ON messages.msg_type_id = ref_BelmeMex_msg_type.msg_type_id INNER JOIN " & _
        "agent ON messages.agent_uuid = agent.agent_uuid INNER JOIN BelmeMex_agent ON agent.agent_uuid = BelmeMex_agent.agent_uuid " & _
        "ON asset_msgs.msg_UUID = messages.UUID  INNER JOIN ref_BelmeMex_asset_type ON asset.as_db_site = ref_BelmeMex_asset_type.as_db_site AND " & _
        "asset.as_db_id = ref_BelmeMex_asset_type.as_db_id And asset.as_type_code = ref_BelmeMex_asset_type.as_type_code INNER JOIN " & _
        "asset_on_segment ON asset.UUID = asset_on_segment.asset_UUID INNER JOIN health_level_type ON asset.lc_health_level_id=health_level_type.health_lev_type_code " & _
        "left join segment_on_site on asset_on_segment.segment_UUID= segment_on_site.segment_UUID "

        If sWhere_Clause <> "" Then
            sSql = sSql & " where " & sWhere_Clause & " and messages.msg_type_id <> 8 "
        Else
            sSql = sSql & " where messages.msg_type_id <> 8"
        End If

        ' Sorting by user tag and then by gmt_created DESC puts each asset's messages together,
        ' newest first.
        sSql = sSql & " order by asset.user_tag_ident, messages.gmt_created DESC"

        ' Clear removes earlier rows from every table of the DataSet before the fill.
        return_dataset.Clear()

        sqlCommand.CommandText = sSql
        sqlCommand.Connection = sql_connection
        sqlAdapter.SelectCommand = sqlCommand
        sqlAdapter.Fill(return_dataset, "q_belmemex_as_msg_list_by_asset_list")

        q_belmemex_as_msg_list_by_asset_list = return_dataset.Tables("q_belmemex_as_msg_list_by_asset_list").Rows.Count


    End Function

    ''' <summary>
    ''' Reads numeric message values joined to their nc type, message, group mapping and engineering
    ''' unit. A UUID filter is applied to msg_num_data.msg_UUID. When msg_id_filter_list is
    ''' non-empty, it replaces all filters as raw 'msg_UUID in' text that must include its own
    ''' parentheses.
    ''' </summary>
    Public Function q_belmemex_msg_num_data(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional msg_id_filter_list As String = "", Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sWhere_Clause As String = ""
        Dim iParameterIdx As Integer
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter

        If msg_id_filter_list = "" Then
            For iParameterIdx = 0 To UBound(sql_parameters)
                If sql_parameters(iParameterIdx, 1) <> "" Then
                    Select Case UCase(RTrim(sql_parameters(iParameterIdx, 0)))
                        Case "UUID"
                            sWhere_Clause = sWhere_Clause & "msg_num_data.msg_UUID = @p" & iParameterIdx & " and "
                            sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
                        Case Else
                            sWhere_Clause = sWhere_Clause & "msg_num_data." & sql_parameters(iParameterIdx, 0) & " = @p" & iParameterIdx & " and "
                            sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
                    End Select
                End If
            Next
        Else
            sWhere_Clause = " msg_num_data.msg_UUID in " & msg_id_filter_list
        End If

        ' The group mapping is linked through the nc type id, so a value whose nc type belongs to
        ' several message types yields one row per group. DISTINCT then removes rows whose
        ' selected columns coincide.
        sSql = "Select DISTINCT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM msg_num_data " & _
            "INNER JOIN ref_BelmeMex_msg_nc_type ON msg_num_data.belmemex_msg_nc_type_id = ref_BelmeMex_msg_nc_type.belmemex_msg_nc_type_id INNER JOIN " & _
            "messages ON msg_num_data.msg_UUID = messages.UUID INNER JOIN " & _
       "ref_BelmeMex_msg_group      INNER JOIN ref_BelmeMex_grp_msg_nc_type ON ref_BelmeMex_msg_group.msg_type_id = ref_BelmeMex_grp_msg_nc_type.msg_type_id ON " & _
       "ref_BelmeMex_msg_nc_type.belmemex_msg_nc_type_id = ref_BelmeMex_grp_msg_nc_type.belmemex_msg_nc_type_id INNER JOIN eng_unit_type ON msg_num_data.eu_db_site = " & _
       "eng_unit_type.eu_db_site AND      msg_num_data.eu_db_id = eng_unit_type.eu_db_id And msg_num_data.eu_type_code = eng_unit_type.eu_type_code "
        If sWhere_Clause <> "" Then
            sSql = sSql & " where " & ClsUtil.removeLastAndORInString(sWhere_Clause)
        End If


        sqlCommand.CommandText = sSql
        sqlCommand.Connection = sql_connection
        sqlAdapter.SelectCommand = sqlCommand
        sqlAdapter.Fill(return_dataset, "q_belmemex_msg_num_data")

        q_belmemex_msg_num_data = return_dataset.Tables("q_belmemex_msg_num_data").Rows.Count

    End Function

    ''' <summary>
    ''' Character counterpart of q_belmemex_msg_num_data, reading msg_chr_data. It maps UUID and
    ''' handles the raw filter list in the same way.
    ''' </summary>
    Public Function q_belmemex_msg_chr_data(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional msg_id_filter_list As String = "", Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sWhere_Clause As String = ""
        Dim iParameterIdx As Integer
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter

        If msg_id_filter_list = "" Then
            For iParameterIdx = 0 To UBound(sql_parameters)
                If sql_parameters(iParameterIdx, 1) <> "" Then
                    Select Case UCase(RTrim(sql_parameters(iParameterIdx, 0)))
                        Case "UUID"
                            sWhere_Clause = sWhere_Clause & "msg_chr_data.msg_UUID = @p" & iParameterIdx & " and "
                            sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
                        Case Else
                            sWhere_Clause = sWhere_Clause & "msg_chr_data." & sql_parameters(iParameterIdx, 0) & " = @p" & iParameterIdx & " and "
                            sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
                    End Select
                End If
            Next
        Else
            sWhere_Clause = " msg_chr_data.msg_UUID in " & msg_id_filter_list
        End If


        ' The joins mirror the numeric query: nc type, message, the nested group-to-mapping pair,
        ' and the engineering unit on its three-part key.
        sSql = "Select DISTINCT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM msg_chr_data " & _
           " INNER JOIN ref_BelmeMex_msg_nc_type ON msg_chr_data.belmemex_msg_nc_type_id =" & _
           "ref_BelmeMex_msg_nc_type.belmemex_msg_nc_type_id " & _
           " INNER JOIN messages ON msg_chr_data.msg_UUID = messages.UUID INNER JOIN " & _
           "ref_BelmeMex_msg_group      INNER JOIN ref_BelmeMex_grp_msg_nc_type ON ref_BelmeMex_msg_group.msg_type_id =" & _
           "ref_BelmeMex_grp_msg_nc_type.msg_type_id  ON ref_BelmeMex_msg_nc_type.belmemex_msg_nc_type_id =" & _
           "ref_BelmeMex_grp_msg_nc_type.belmemex_msg_nc_type_id " & _
           " INNER JOIN eng_unit_type ON msg_chr_data.eu_db_site = eng_unit_type.eu_db_site AND msg_chr_data.eu_db_id = " & _
           "    eng_unit_type.eu_db_id AND msg_chr_data.eu_type_code = eng_unit_type.eu_type_code "
        If sWhere_Clause <> "" Then
            sSql = sSql & " where " & ClsUtil.removeLastAndORInString(sWhere_Clause)
        End If


        sqlCommand.CommandText = sSql
        sqlCommand.Connection = sql_connection
        sqlAdapter.SelectCommand = sqlCommand
        sqlAdapter.Fill(return_dataset, "q_belmemex_msg_chr_data")

        q_belmemex_msg_chr_data = return_dataset.Tables("q_belmemex_msg_chr_data").Rows.Count

    End Function

    ''' <summary>
    ''' Reads msg_blob_data rows, mapping UUID to msg_UUID and every other name to a msg_blob_data
    ''' column. The WHERE keyword is always written, so at least one non-blank filter is needed for
    ''' a complete statement.
    ''' </summary>
    Public Function q_belmemex_msg_blob_data(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sWhere_Clause As String = ""
        Dim iParameterIdx As Integer
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter

        For iParameterIdx = 0 To UBound(sql_parameters)
            If sql_parameters(iParameterIdx, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(iParameterIdx, 0)))
                    Case "UUID"
                        sWhere_Clause = sWhere_Clause & "msg_blob_data.msg_UUID = @p" & iParameterIdx & " and "
                        sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
                    Case Else
                        sWhere_Clause = sWhere_Clause & "msg_blob_data." & sql_parameters(iParameterIdx, 0) & " = @p" & iParameterIdx & " and "
                        sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
                End Select
            End If
        Next

        sSql = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM msg_blob_data WHERE " & _
           ClsUtil.removeLastAndORInString(sWhere_Clause)


        sqlCommand.CommandText = sSql
        sqlCommand.Connection = sql_connection
        sqlAdapter.SelectCommand = sqlCommand
        sqlAdapter.Fill(return_dataset, "q_belmemex_msg_blob_data")

        q_belmemex_msg_blob_data = return_dataset.Tables("q_belmemex_msg_blob_data").Rows.Count

    End Function

    ''' <summary>
    ''' Lists blob rows or, with COUNT_ONLY set to 1, counts them. A non-empty msg_id_filter_list
    ''' replaces the filters and also skips COUNT_ONLY, because the parameter loop does not run.
    ''' </summary>
    Public Function q_belmemex_msg_blob_data_list(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional msg_id_filter_list As String = "", Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sWhere_Clause As String = ""
        Dim iParameterIdx As Integer
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter

        Dim bCountOnly As Boolean

        If msg_id_filter_list = "" Then
            For iParameterIdx = 0 To UBound(sql_parameters)
                If sql_parameters(iParameterIdx, 1) <> "" Then
                    Select Case UCase(RTrim(sql_parameters(iParameterIdx, 0)))
                        Case "COUNT_ONLY"
                            If sql_parameters(iParameterIdx, 1) = 1 Then
                                bCountOnly = True
                            End If
                        Case "UUID"
                            sWhere_Clause = sWhere_Clause & "msg_blob_data.msg_UUID = @p" & iParameterIdx & " and "
                            sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
                        Case Else
                            sWhere_Clause = sWhere_Clause & "msg_blob_data." & sql_parameters(iParameterIdx, 0) & " = @p" & iParameterIdx & " and "
                            sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
                    End Select
                End If
            Next
        Else
            sWhere_Clause = " msg_blob_data.msg_UUID in " & msg_id_filter_list
        End If

        ' Count mode selects count(*) over the same filter, and the filled table then holds one
        ' row with one cell.
        If bCountOnly = True Then
            sSql = "Select count(*) from msg_blob_data "
        Else
            sSql = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM msg_blob_data "
        End If
        If sWhere_Clause <> "" Then
            sSql = sSql & " where " & ClsUtil.removeLastAndORInString(sWhere_Clause)
        End If


        sqlCommand.CommandText = sSql
        sqlCommand.Connection = sql_connection
        sqlAdapter.SelectCommand = sqlCommand
        sqlAdapter.Fill(return_dataset, "q_belmemex_msg_blob_data_list")
        ' In count mode the count is read from the first cell of the first table in the DataSet.
        ' The DataSet should therefore not already hold another table ahead of this one. The value
        ' is converted to Integer on assignment.
        If bCountOnly = True Then
            q_belmemex_msg_blob_data_list = return_dataset.Tables(0).Rows(0).Item(0)
        Else
            q_belmemex_msg_blob_data_list = return_dataset.Tables("q_belmemex_msg_blob_data_list").Rows.Count
        End If

    End Function

    ''' <summary>
    ''' Reads blob rows for messages linked through asset_msgs. UUID maps to asset_msgs.msg_UUID,
    ''' other names filter asset_msgs columns, and COUNT_ONLY works as in the list method.
    ''' </summary>
    Public Function q_belmemex_msg_blob_data_list_by_asset(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sWhere_Clause As String = ""
        Dim iParameterIdx As Integer
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter

        Dim bCountOnly As Boolean

        For iParameterIdx = 0 To UBound(sql_parameters)
            If sql_parameters(iParameterIdx, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(iParameterIdx, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(iParameterIdx, 1) = 1 Then
                            bCountOnly = True
                        End If
                    Case "UUID"
                        sWhere_Clause = sWhere_Clause & "asset_msgs.msg_UUID = @p" & iParameterIdx & " and "
                        sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
                    Case Else
                        sWhere_Clause = sWhere_Clause & "asset_msgs." & sql_parameters(iParameterIdx, 0) & " = @p" & iParameterIdx & " and "
                        sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
                End Select
            End If
        Next
        ' count(*) counts joined rows, so a blob whose message is linked to two assets counts
        ' twice.
        If bCountOnly = True Then
            sSql = "Select count(*) from msg_blob_data INNER JOIN asset_msgs ON msg_blob_data.msg_UUID = asset_msgs.msg_UUID "
        Else
            sSql = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM msg_blob_data " & _
            "INNER JOIN asset_msgs ON msg_blob_data.msg_UUID = asset_msgs.msg_UUID "
        End If
        If sWhere_Clause <> "" Then
            sSql = sSql & " where " & ClsUtil.removeLastAndORInString(sWhere_Clause)
        End If


        sqlCommand.CommandText = sSql
        sqlCommand.Connection = sql_connection
        sqlAdapter.SelectCommand = sqlCommand
        sqlAdapter.Fill(return_dataset, "q_belmemex_msg_blob_data_list_by_asset")
        If bCountOnly = True Then
            q_belmemex_msg_blob_data_list_by_asset = return_dataset.Tables(0).Rows(0).Item(0)
        Else
            q_belmemex_msg_blob_data_list_by_asset = return_dataset.Tables("q_belmemex_msg_blob_data_list_by_asset").Rows.Count
        End If


    End Function

    ''' <summary>
    ''' Reads blob rows for messages linked through segment_msgs. COUNT_ONLY is recognised by name
    ''' before the blank check, so it never becomes a column filter whatever its value.
    ''' </summary>
    Public Function q_belmemex_msg_blob_data_list_by_segment(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sWhere_Clause As String = ""
        Dim iParameterIdx As Integer
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter

        Dim bCountOnly As Boolean

        For iParameterIdx = 0 To UBound(sql_parameters)
            If UCase(RTrim(sql_parameters(iParameterIdx, 0))) = "COUNT_ONLY" Then
                If sql_parameters(iParameterIdx, 1) = 1 Then
                    bCountOnly = True
                End If
            ElseIf sql_parameters(iParameterIdx, 1) <> "" Then
                sWhere_Clause = sWhere_Clause & "segment_msgs." & sql_parameters(iParameterIdx, 0) & " = @p" & iParameterIdx & " and "
                sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
            End If
        Next
        ' The clause is trimmed here and passed through removeLastAndORInString again below when
        ' it is attached after where.
        sWhere_Clause = ClsUtil.removeLastAndORInString(sWhere_Clause)
        If bCountOnly = True Then
            sSql = "Select count(*) from msg_blob_data INNER JOIN segment_msgs ON msg_blob_data.msg_UUID = segment_msgs.msg_UUID "
        Else
            sSql = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM msg_blob_data " & _
            "INNER JOIN segment_msgs ON msg_blob_data.msg_UUID = segment_msgs.msg_UUID "
        End If

        If sWhere_Clause <> "" Then
            sSql = sSql & " where " & ClsUtil.removeLastAndORInString(sWhere_Clause)
        End If


        sqlCommand.CommandText = sSql
        sqlCommand.Connection = sql_connection
        sqlAdapter.SelectCommand = sqlCommand
        sqlAdapter.Fill(return_dataset, "q_belmemex_msg_blob_data_list_by_segment")
        If bCountOnly = True Then
            q_belmemex_msg_blob_data_list_by_segment = return_dataset.Tables(0).Rows(0).Item(0)
        Else
            q_belmemex_msg_blob_data_list_by_segment = return_dataset.Tables("q_belmemex_msg_blob_data_list_by_segment").Rows.Count
        End If

    End Function

    ''' <summary>
    ''' Reads blob rows for messages referenced by as_schedule, filtered on as_schedule columns.
    ''' Count mode counts rows of the same three-table join.
    ''' </summary>
    Public Function q_belmemex_schedule_msg_blob_data_list_by_asset(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sWhere_Clause As String = ""
        Dim iParameterIdx As Integer
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter

        Dim bCountOnly As Boolean

        For iParameterIdx = 0 To UBound(sql_parameters)
            If UCase(RTrim(sql_parameters(iParameterIdx, 0))) = "COUNT_ONLY" Then
                If sql_parameters(iParameterIdx, 1) = 1 Then
                    bCountOnly = True
                End If
            ElseIf sql_parameters(iParameterIdx, 1) <> "" Then
                sWhere_Clause = sWhere_Clause & "as_schedule." & sql_parameters(iParameterIdx, 0) & " = @p" & iParameterIdx & " and "
                sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
            End If
        Next

        If bCountOnly = True Then
            ' As with the other joined counts, a message referenced by several schedule rows is
            ' counted once per row.
            sSql = "Select count(*) FROM messages INNER JOIN msg_blob_data ON messages.UUID = msg_blob_data.msg_UUID INNER JOIN as_schedule ON messages.UUID = as_schedule.msg_UUID "
        Else
            sSql = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM messages " & _
                "INNER JOIN msg_blob_data ON messages.UUID = msg_blob_data.msg_UUID "
            sSql = sSql & "INNER JOIN  as_schedule ON messages.UUID = as_schedule.msg_UUID "
        End If

        If sWhere_Clause <> "" Then
            sSql = sSql & " where " & ClsUtil.removeLastAndORInString(sWhere_Clause)
        End If


        sqlCommand.CommandText = sSql
        sqlCommand.Connection = sql_connection
        sqlAdapter.SelectCommand = sqlCommand
        sqlAdapter.Fill(return_dataset, "q_belmemex_schedule_msg_blob_data_list_by_asset")
        If bCountOnly = True Then
            q_belmemex_schedule_msg_blob_data_list_by_asset = return_dataset.Tables(0).Rows(0).Item(0)
        Else
            q_belmemex_schedule_msg_blob_data_list_by_asset = return_dataset.Tables("q_belmemex_schedule_msg_blob_data_list_by_asset").Rows.Count
        End If

    End Function

    ''' <summary>
    ''' Same as the asset schedule variant, but joined through sg_schedule and filtered on its
    ''' columns.
    ''' </summary>
    Public Function q_belmemex_schedule_msg_blob_data_list_by_segment(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sWhere_Clause As String = ""
        Dim iParameterIdx As Integer
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter

        Dim bCountOnly As Boolean

        For iParameterIdx = 0 To UBound(sql_parameters)
            If UCase(RTrim(sql_parameters(iParameterIdx, 0))) = "COUNT_ONLY" Then
                If sql_parameters(iParameterIdx, 1) = 1 Then
                    bCountOnly = True
                End If
            ElseIf sql_parameters(iParameterIdx, 1) <> "" Then
                sWhere_Clause = sWhere_Clause & "sg_schedule." & sql_parameters(iParameterIdx, 0) & " = @p" & iParameterIdx & " and "
                sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
            End If
        Next

        If bCountOnly = True Then
            sSql = "Select count(*) FROM messages INNER JOIN msg_blob_data ON messages.UUID = msg_blob_data.msg_UUID INNER JOIN sg_schedule ON messages.UUID = sg_schedule.msg_UUID "
        Else
            sSql = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM messages " & _
                " INNER JOIN msg_blob_data ON messages.UUID = msg_blob_data.msg_UUID "
            sSql = sSql & " INNER JOIN sg_schedule ON messages.UUID = sg_schedule.msg_UUID "
        End If

        If sWhere_Clause <> "" Then
            sSql = sSql & " where " & ClsUtil.removeLastAndORInString(sWhere_Clause)
        End If


        sqlCommand.CommandText = sSql
        sqlCommand.Connection = sql_connection
        sqlAdapter.SelectCommand = sqlCommand
        sqlAdapter.Fill(return_dataset, "q_belmemex_schedule_msg_blob_data_list_by_segment")
        If bCountOnly = True Then
            q_belmemex_schedule_msg_blob_data_list_by_segment = return_dataset.Tables(0).Rows(0).Item(0)
        Else
            q_belmemex_schedule_msg_blob_data_list_by_segment = return_dataset.Tables("q_belmemex_schedule_msg_blob_data_list_by_segment").Rows.Count
        End If

    End Function

    ''' <summary>
    ''' Same pattern, joined through as_schedule_audit and filtered on its columns.
    ''' </summary>
    Public Function q_belmemex_schedule_audit_msg_blob_data_list_by_asset(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sWhere_Clause As String = ""
        Dim iParameterIdx As Integer
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter

        Dim bCountOnly As Boolean

        For iParameterIdx = 0 To UBound(sql_parameters)
            If UCase(RTrim(sql_parameters(iParameterIdx, 0))) = "COUNT_ONLY" Then
                If sql_parameters(iParameterIdx, 1) = 1 Then
                    bCountOnly = True
                End If
            ElseIf sql_parameters(iParameterIdx, 1) <> "" Then
                sWhere_Clause = sWhere_Clause & "as_schedule_audit." & sql_parameters(iParameterIdx, 0) & " = @p" & iParameterIdx & " and "
                sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
            End If
        Next

        If bCountOnly = True Then
            sSql = "Select count(*) FROM messages INNER JOIN msg_blob_data ON messages.UUID = msg_blob_data.msg_UUID INNER JOIN as_schedule_audit ON messages.UUID = as_schedule_audit.msg_UUID "
        Else
            sSql = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM messages " & _
                " INNER JOIN msg_blob_data ON messages.UUID = msg_blob_data.msg_UUID "
            sSql = sSql & " INNER JOIN as_schedule_audit ON messages.UUID = as_schedule_audit.msg_UUID "
        End If

        If sWhere_Clause <> "" Then
            sSql = sSql & " where " & ClsUtil.removeLastAndORInString(sWhere_Clause)
        End If


        sqlCommand.CommandText = sSql
        sqlCommand.Connection = sql_connection
        sqlAdapter.SelectCommand = sqlCommand
        sqlAdapter.Fill(return_dataset, "q_belmemex_schedule_audit_msg_blob_data_list_by_asset")
        If bCountOnly = True Then
            q_belmemex_schedule_audit_msg_blob_data_list_by_asset = return_dataset.Tables(0).Rows(0).Item(0)
        Else
            q_belmemex_schedule_audit_msg_blob_data_list_by_asset = return_dataset.Tables("q_belmemex_schedule_audit_msg_blob_data_list_by_asset").Rows.Count
        End If

    End Function

    ''' <summary>
    ''' Same pattern, joined through sg_schedule_audit and filtered on its columns.
    ''' </summary>
    Public Function q_belmemex_schedule_audit_msg_blob_data_list_by_segment(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sWhere_Clause As String = ""
        Dim iParameterIdx As Integer
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter

        Dim bCountOnly As Boolean

        For iParameterIdx = 0 To UBound(sql_parameters)
            If UCase(RTrim(sql_parameters(iParameterIdx, 0))) = "COUNT_ONLY" Then
                If sql_parameters(iParameterIdx, 1) = 1 Then
                    bCountOnly = True
                End If
            ElseIf sql_parameters(iParameterIdx, 1) <> "" Then
                sWhere_Clause = sWhere_Clause & "sg_schedule_audit." & sql_parameters(iParameterIdx, 0) & " = @p" & iParameterIdx & " and "
                sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
            End If
        Next

        If bCountOnly = True Then
            sSql = "Select count(*) FROM messages INNER JOIN msg_blob_data ON messages.UUID = msg_blob_data.msg_UUID INNER JOIN sg_schedule_audit ON messages.UUID = sg_schedule_audit.msg_UUID "
        Else
            sSql = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM messages " & _
                " INNER JOIN msg_blob_data ON messages.UUID = msg_blob_data.msg_UUID "
            sSql = sSql & " INNER JOIN sg_schedule_audit ON messages.UUID = sg_schedule_audit.msg_UUID "
        End If

        If sWhere_Clause <> "" Then
            sSql = sSql & " where " & ClsUtil.removeLastAndORInString(sWhere_Clause)
        End If


        sqlCommand.CommandText = sSql
        sqlCommand.Connection = sql_connection
        sqlAdapter.SelectCommand = sqlCommand
        sqlAdapter.Fill(return_dataset, "q_belmemex_schedule_audit_msg_blob_data_list_by_segment")
        If bCountOnly = True Then
            q_belmemex_schedule_audit_msg_blob_data_list_by_segment = return_dataset.Tables(0).Rows(0).Item(0)
        Else
            q_belmemex_schedule_audit_msg_blob_data_list_by_segment = return_dataset.Tables("q_belmemex_schedule_audit_msg_blob_data_list_by_segment").Rows.Count
        End If

    End Function
    ''' <summary>
    ''' Lists allowed message values with their nc type, sorted by ordering_seq. Filter values are
    ''' written into the text as quoted literals with single quotes doubled. In count mode the
    ''' finished SELECT text goes to GetCountOnly and its result is returned at once, without
    ''' filling return_dataset.
    ''' </summary>
    Public Function q_belmemex_msg_value_list(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sWhere_Clause As String = ""
        Dim iParameterIdx As Integer
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter
        Dim bCounting_Only As Boolean
        Dim iCount, iReturnValue As Integer

        For iParameterIdx = 0 To UBound(sql_parameters)
            ' COUNT_ONLY is tested by name first, so it is never added as a filter, and a blank
            ' COUNT_ONLY value leaves counting off.
            If UCase(RTrim(sql_parameters(iParameterIdx, 0))) <> "COUNT_ONLY" Then
                If sql_parameters(iParameterIdx, 1) <> "" Then
                    sWhere_Clause = sWhere_Clause & "ref_belmemex_msg_values." & sql_parameters(iParameterIdx, 0) & "='" & Replace(CStr(sql_parameters(iParameterIdx, 1)), "'", "''") & "' and "
                End If
            ElseIf sql_parameters(iParameterIdx, 1) <> "" Then
                If sql_parameters(iParameterIdx, 1) = 1 Then
                    bCounting_Only = True
                End If
            End If
        Next

        sSql = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM ref_belmemex_msg_values INNER JOIN ref_BelmeMex_msg_nc_type ON ref_BelmeMex_msg_values.belmemex_msg_nc_type_id = ref_BelmeMex_msg_nc_type.belmemex_msg_nc_type_id "
        If sWhere_Clause <> "" Then sSql = sSql & " where " & ClsUtil.removeLastAndORInString(sWhere_Clause)
        sSql = sSql & " order by ordering_seq"

        If bCounting_Only = True Then
            ' The flag True and iReturnValue are passed along with the text. Only the function
            ' result is used as the count.
            iCount = _clsDBGlobs.GetCountOnly(sql_connection, sSql, True, iReturnValue)
            q_belmemex_msg_value_list = iCount
            Exit Function
        Else
            sqlCommand.CommandText = sSql
            sqlCommand.Connection = sql_connection
            sqlAdapter.SelectCommand = sqlCommand
            ' The table is named msg_value_list rather than after the method, and the return value
            ' reads that same name.
            sqlAdapter.Fill(return_dataset, "msg_value_list")
        End If

        q_belmemex_msg_value_list = return_dataset.Tables("msg_value_list").Rows.Count

    End Function

    ''' <summary>
    ''' Lists pre-test message rows. It writes filter values as quote-doubled literals and offers
    ''' the same count-only shortcut through GetCountOnly.
    ''' </summary>
    Public Function q_belmemex_pre_test_msg_list(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sWhere_Clause As String = ""
        Dim iParameterIdx As Integer
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter

        Dim bCounting_Only As Boolean

        Dim iCount, iReturnValue As Integer

        For iParameterIdx = 0 To UBound(sql_parameters)
            If UCase(RTrim(sql_parameters(iParameterIdx, 0))) = "COUNT_ONLY" Then
                If sql_parameters(iParameterIdx, 1) = 1 Then
                    bCounting_Only = True
                End If
            ElseIf sql_parameters(iParameterIdx, 1) <> "" Then
                sWhere_Clause = sWhere_Clause & "ref_belmemex_pre_test_msgs." & sql_parameters(iParameterIdx, 0) & " = '" & Replace(CStr(sql_parameters(iParameterIdx, 1)), "'", "''") & "' and "
            End If
        Next

        sSql = "Select  " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM ref_belmemex_pre_test_msgs "
        If sWhere_Clause <> "" Then sSql = sSql & "where " & ClsUtil.removeLastAndORInString(sWhere_Clause)

        If bCounting_Only = True Then
            ' The count path returns before the fill, so return_dataset is not touched and may be
            ' omitted in that mode.
            iCount = _clsDBGlobs.GetCountOnly(sql_connection, sSql, True, iReturnValue)
            q_belmemex_pre_test_msg_list = iCount
            Exit Function
        Else
            sqlCommand.CommandText = sSql
            sqlCommand.Connection = sql_connection
            sqlAdapter.SelectCommand = sqlCommand
            sqlAdapter.Fill(return_dataset, "q_belmemex_pre_test_msg_list")
        End If


        q_belmemex_pre_test_msg_list = return_dataset.Tables("q_belmemex_pre_test_msg_list").Rows.Count


    End Function
    ''' <summary>
    ''' Equality filters on the faultzone record reference table, with where added only when some
    ''' filter is set.
    ''' </summary>
    Public Function q_belmemex_faultzone_rec_list(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sWhere_Clause As String = ""
        Dim iParameterIdx As Integer
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter

        For iParameterIdx = 0 To UBound(sql_parameters)
            If sql_parameters(iParameterIdx, 1) <> "" Then
                sWhere_Clause = sWhere_Clause & "ref_belmemex_faultzone_rec." & sql_parameters(iParameterIdx, 0) & " = @p" & iParameterIdx & " and "
                sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
            End If
        Next
        sSql = "Select  " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM ref_belmemex_faultzone_rec "
        If sWhere_Clause <> "" Then sSql = sSql & "where " & ClsUtil.removeLastAndORInString(sWhere_Clause)

        sqlCommand.CommandText = sSql
        sqlCommand.Connection = sql_connection
        sqlAdapter.SelectCommand = sqlCommand
        sqlAdapter.Fill(return_dataset, "q_belmemex_faultzone_rec_list")

        q_belmemex_faultzone_rec_list = return_dataset.Tables("q_belmemex_faultzone_rec_list").Rows.Count


    End Function
    ''' <summary>
    ''' Equality filters on the faultzone description reference table, with where added only when
    ''' some filter is set.
    ''' </summary>
    Public Function q_belmemex_faultzone_desc_list(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sWhere_Clause As String = ""
        Dim iParameterIdx As Integer
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter

        For iParameterIdx = 0 To UBound(sql_parameters)
            If sql_parameters(iParameterIdx, 1) <> "" Then
                sWhere_Clause = sWhere_Clause & "ref_belmemex_faultzone_desc." & sql_parameters(iParameterIdx, 0) & " = @p" & iParameterIdx & " and "
                sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
            End If
        Next
        sSql = "Select  " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM ref_belmemex_faultzone_desc "
        If sWhere_Clause <> "" Then sSql = sSql & "where " & ClsUtil.removeLastAndORInString(sWhere_Clause)

        sqlCommand.CommandText = sSql
        sqlCommand.Connection = sql_connection
        sqlAdapter.SelectCommand = sqlCommand
        sqlAdapter.Fill(return_dataset, "q_belmemex_faultzone_desc_list")

        q_belmemex_faultzone_desc_list = return_dataset.Tables("q_belmemex_faultzone_desc_list").Rows.Count


    End Function
    ''' <summary>
    ''' Lists faultzones joined to the asset-to-faultzone type table. DISTINCT is used because one
    ''' faultzone can map to several asset types. FAULTZONE_ID filters the faultzone table, and
    ''' every other name filters the mapping table.
    ''' </summary>
    Public Function q_belmemex_faultzone_list(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sWhere_Clause As String = ""
        Dim iParameterIdx As Integer
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter

        For iParameterIdx = 0 To UBound(sql_parameters)
            If sql_parameters(iParameterIdx, 1) <> "" Then
                If UCase(RTrim(sql_parameters(iParameterIdx, 0))) = "FAULTZONE_ID" Then
                    sWhere_Clause = sWhere_Clause & "ref_belmemex_faultzone." & sql_parameters(iParameterIdx, 0) & " = @p" & iParameterIdx & " And "
                    sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
                Else
                    sWhere_Clause = sWhere_Clause & "ref_BelmeMex_asset_faultzone_type." & sql_parameters(iParameterIdx, 0) & " = @p" & iParameterIdx & " And "
                    sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
                End If
            End If
        Next
        sSql = "Select DISTINCT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM ref_BelmeMex_faultzone" & _
            " INNER JOIN ref_BelmeMex_asset_faultzone_type ON ref_BelmeMex_faultzone.faultzone_id = ref_BelmeMex_asset_faultzone_type.faultzone_id"
        If sWhere_Clause <> "" Then sSql = sSql & " where " & ClsUtil.removeLastAndORInString(sWhere_Clause)

        sqlCommand.CommandText = sSql
        sqlCommand.Connection = sql_connection
        sqlAdapter.SelectCommand = sqlCommand
        sqlAdapter.Fill(return_dataset, "q_belmemex_faultzone_list")

        q_belmemex_faultzone_list = return_dataset.Tables("q_belmemex_faultzone_list").Rows.Count


    End Function
    ''' <summary>
    ''' Empty-schema fill for the faultzone description reference table.
    ''' </summary>
    Public Function q_belmemex_faultzone_desc_tmp(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter

        sSql = "SELECT * from ref_belmemex_faultzone_desc where 1 = 2"


        sqlCommand.CommandText = sSql
        sqlCommand.Connection = sql_connection
        sqlAdapter.SelectCommand = sqlCommand
        sqlAdapter.Fill(return_dataset, "q_belmemex_faultzone_desc_tmp")

        q_belmemex_faultzone_desc_tmp = return_dataset.Tables("q_belmemex_faultzone_desc_tmp").Rows.Count


    End Function
    ''' <summary>
    ''' Empty-schema fill for the faultzone record reference table.
    ''' </summary>
    Public Function q_belmemex_faultzone_rec_tmp(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter

        sSql = "SELECT * from ref_belmemex_faultzone_rec where 1 = 2"


        sqlCommand.CommandText = sSql
        sqlCommand.Connection = sql_connection
        sqlAdapter.SelectCommand = sqlCommand
        sqlAdapter.Fill(return_dataset, "q_belmemex_faultzone_rec_tmp")

        q_belmemex_faultzone_rec_tmp = return_dataset.Tables("q_belmemex_faultzone_rec_tmp").Rows.Count


    End Function
    ''' <summary>
    ''' Empty-schema fill for user_faultzone_desc.
    ''' </summary>
    Public Function q_user_faultzone_desc_tmp(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter

        sSql = "SELECT * from user_faultzone_desc where 1 = 2"


        sqlCommand.CommandText = sSql
        sqlCommand.Connection = sql_connection
        sqlAdapter.SelectCommand = sqlCommand
        sqlAdapter.Fill(return_dataset, "q_user_faultzone_desc_tmp")

        q_user_faultzone_desc_tmp = return_dataset.Tables("q_user_faultzone_desc_tmp").Rows.Count


    End Function
    ''' <summary>
    ''' Empty-schema fill for user_faultzone_rec.
    ''' </summary>
    Public Function q_user_faultzone_rec_tmp(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter

        sSql = "SELECT * from user_faultzone_rec where 1 = 2"


        sqlCommand.CommandText = sSql
        sqlCommand.Connection = sql_connection
        sqlAdapter.SelectCommand = sqlCommand
        sqlAdapter.Fill(return_dataset, "q_user_faultzone_rec_tmp")

        q_user_faultzone_rec_tmp = return_dataset.Tables("q_user_faultzone_rec_tmp").Rows.Count


    End Function
    ''' <summary>
    ''' Equality filters on the measurement-location base type description reference table.
    ''' </summary>
    Public Function q_belmemex_mloc_base_type_desc_list(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sWhere_Clause As String = ""
        Dim iParameterIdx As Integer
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter

        For iParameterIdx = 0 To UBound(sql_parameters)
            If sql_parameters(iParameterIdx, 1) <> "" Then
                sWhere_Clause = sWhere_Clause & "ref_belmemex_mloc_base_type_desc." & sql_parameters(iParameterIdx, 0) & " = @p" & iParameterIdx & " and "
                sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
            End If
        Next
        sSql = "Select  " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM ref_belmemex_mloc_base_type_desc "
        If sWhere_Clause <> "" Then sSql = sSql & "where " & ClsUtil.removeLastAndORInString(sWhere_Clause)

        sqlCommand.CommandText = sSql
        sqlCommand.Connection = sql_connection
        sqlAdapter.SelectCommand = sqlCommand
        sqlAdapter.Fill(return_dataset, "q_belmemex_mloc_base_type_desc_list")

        q_belmemex_mloc_base_type_desc_list = return_dataset.Tables("q_belmemex_mloc_base_type_desc_list").Rows.Count


    End Function

    ''' <summary>
    ''' Equality filters on user_mloc_base_type_desc.
    ''' </summary>
    Public Function q_user_mloc_base_type_desc_list(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sWhere_Clause As String = ""
        Dim iParameterIdx As Integer
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter

        For iParameterIdx = 0 To UBound(sql_parameters)
            If sql_parameters(iParameterIdx, 1) <> "" Then
                sWhere_Clause = sWhere_Clause & "user_mloc_base_type_desc." & sql_parameters(iParameterIdx, 0) & " = @p" & iParameterIdx & " and "
                sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
            End If
        Next
        sSql = "Select  " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM user_mloc_base_type_desc "
        If sWhere_Clause <> "" Then sSql = sSql & "where " & ClsUtil.removeLastAndORInString(sWhere_Clause)

        sqlCommand.CommandText = sSql
        sqlCommand.Connection = sql_connection
        sqlAdapter.SelectCommand = sqlCommand
        sqlAdapter.Fill(return_dataset, "q_user_mloc_base_type_desc_list")

        q_user_mloc_base_type_desc_list = return_dataset.Tables("q_user_mloc_base_type_desc_list").Rows.Count


    End Function
    ''' <summary>
    ''' Empty-schema fill for user_mloc_base_type_desc. The filters are bound and ANDed after 'where
    ''' 1 = 2', so they cannot add rows, and the result is still the empty table shape.
    ''' </summary>
    Public Function q_user_mloc_base_type_desc_tmp(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sWhere_Clause As String = ""
        Dim iParameterIdx As Integer
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter

        For iParameterIdx = 0 To UBound(sql_parameters)
            If sql_parameters(iParameterIdx, 1) <> "" Then
                sWhere_Clause = sWhere_Clause & "user_mloc_base_type_desc." & sql_parameters(iParameterIdx, 0) & " = @p" & iParameterIdx & " and "
                sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
            End If
        Next
        sSql = "SELECT * from user_mloc_base_type_desc where 1 = 2"
        If sWhere_Clause <> "" Then sSql = sSql & " and " & ClsUtil.removeLastAndORInString(sWhere_Clause)

        sqlCommand.CommandText = sSql
        sqlCommand.Connection = sql_connection
        sqlAdapter.SelectCommand = sqlCommand
        sqlAdapter.Fill(return_dataset, "q_user_mloc_base_type_desc_tmp")

        q_user_mloc_base_type_desc_tmp = return_dataset.Tables("q_user_mloc_base_type_desc_tmp").Rows.Count


    End Function
    ''' <summary>
    ''' Equality filters on user_faultzone_desc, with WHERE added only when some filter is set.
    ''' </summary>
    Public Function q_user_faultzone_desc(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sWhere_Clause As String = ""
        Dim iParameterIdx As Integer
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter

        For iParameterIdx = 0 To UBound(sql_parameters)
            If sql_parameters(iParameterIdx, 1) <> "" Then
                sWhere_Clause = sWhere_Clause & "user_faultzone_desc." & sql_parameters(iParameterIdx, 0) & " = @p" & iParameterIdx & " and "
                sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
            End If
        Next
        sSql = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM user_faultzone_desc "
        If sWhere_Clause <> "" Then sSql = sSql & " WHERE " & ClsUtil.removeLastAndORInString(sWhere_Clause)

        sqlCommand.CommandText = sSql
        sqlCommand.Connection = sql_connection
        sqlAdapter.SelectCommand = sqlCommand
        sqlAdapter.Fill(return_dataset, "q_user_faultzone_desc")

        q_user_faultzone_desc = return_dataset.Tables("q_user_faultzone_desc").Rows.Count

    End Function
    ''' <summary>
    ''' Equality filters on user_faultzone_rec, with WHERE added only when some filter is set.
    ''' </summary>
    Public Function q_user_faultzone_rec(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sWhere_Clause As String = ""
        Dim iParameterIdx As Integer
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter

        For iParameterIdx = 0 To UBound(sql_parameters)
            If sql_parameters(iParameterIdx, 1) <> "" Then
                sWhere_Clause = sWhere_Clause & "user_faultzone_rec." & sql_parameters(iParameterIdx, 0) & " = @p" & iParameterIdx & " and "
                sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
            End If
        Next
        sSql = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM user_faultzone_rec "
        If sWhere_Clause <> "" Then sSql = sSql & " WHERE " & ClsUtil.removeLastAndORInString(sWhere_Clause)

        sqlCommand.CommandText = sSql
        sqlCommand.Connection = sql_connection
        sqlAdapter.SelectCommand = sqlCommand
        sqlAdapter.Fill(return_dataset, "q_user_faultzone_rec")

        q_user_faultzone_rec = return_dataset.Tables("q_user_faultzone_rec").Rows.Count


    End Function
    ''' <summary>
    ''' Lists measurement-location base types reachable from asset section types through the
    ''' meas_loc_type and meas_loc tables. Filters apply to the as_sect_type table.
    ''' </summary>
    Public Function q_belmemex_mloc_base_type_by_as_type_list(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sWhere_Clause As String = ""
        Dim iParameterIdx As Integer
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter

        For iParameterIdx = 0 To UBound(sql_parameters)
            If sql_parameters(iParameterIdx, 1) <> "" Then
                sWhere_Clause = sWhere_Clause & "ref_BelmeMex_as_sect_type." & sql_parameters(iParameterIdx, 0) & " = @p" & iParameterIdx & " and "
                sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
            End If
        Next
        sSql = "SELECT DISTINCT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM ref_BelmeMex_mloc_base_type INNER JOIN ref_BelmeMex_meas_loc_type ON ref_BelmeMex_mloc_base_type.belmemex_mloc_base_type_id = ref_BelmeMex_meas_loc_type.belmemex_mloc_base_type_id INNER JOIN ref_BelmeMex_meas_loc ON ref_BelmeMex_meas_loc_type.belmemex_mloc_type_id = ref_BelmeMex_meas_loc.belmemex_mloc_type_id" & _
            " INNER JOIN ref_BelmeMex_as_sect_type ON ref_BelmeMex_meas_loc.belmemex_as_sect_id = ref_BelmeMex_as_sect_type.belmemex_as_sect_id "
        ' With filters, rows are ordered by base type name only. Without them, rows are ordered by
        ' asset type id first, so the names come grouped per asset type.
        If sWhere_Clause <> "" Then
            sSql = sSql & " WHERE " & ClsUtil.removeLastAndORInString(sWhere_Clause) & " ORDER BY ref_belmemex_mloc_base_type.belmemex_mloc_type_name "
        Else
            sSql = sSql & " ORDER BY ref_BelmeMex_as_sect_type.belmemex_as_type_id, ref_belmemex_mloc_base_type.belmemex_mloc_type_name "
        End If

        sqlCommand.CommandText = sSql
        sqlCommand.Connection = sql_connection
        sqlAdapter.SelectCommand = sqlCommand
        sqlAdapter.Fill(return_dataset, "q_belmemex_mloc_base_type_by_as_type_list")

        q_belmemex_mloc_base_type_by_as_type_list = return_dataset.Tables("q_belmemex_mloc_base_type_by_as_type_list").Rows.Count


    End Function

    ''' <summary>
    ''' Deletes the messages rows whose UUIDs are linked from asset_msgs rows matching the filters.
    ''' It first reads the matching msg_UUID values, then issues one DELETE with them in a quoted IN
    ''' list inside a transaction. No value is assigned to the function name, so it returns 0.
    ''' </summary>
    Public Function Delete_Asset_Msgs(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sWhere_Clause As String = ""
        Dim iParameterIdx As Integer
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter

        Dim sDelete_SQL As String

        Dim oTransaction As SqlClient.SqlTransaction
        Dim oCommand As SqlClient.SqlCommand

        Dim sReturnValues(,) As Object = New Object(0, 0) {}

        For iParameterIdx = 0 To UBound(sql_parameters)
            If sql_parameters(iParameterIdx, 1) <> "" Then
                ' Values are written as quoted literals with single quotes doubled.
                sWhere_Clause = sWhere_Clause & "asset_msgs." & sql_parameters(iParameterIdx, 0) & " = '" & Replace(CStr(sql_parameters(iParameterIdx, 1)), "'", "''") & "' and "
            End If
        Next
        sWhere_Clause = ClsUtil.removeLastAndORInString(sWhere_Clause)

        ' The where keyword is written unconditionally, so at least one non-blank filter is
        ' required.
        sSql = "SELECT msg_UUID from asset_msgs where " & sWhere_Clause
        Dim sdaMeas_Loc As New SqlClient.SqlDataAdapter(sSql, sql_connection)
        Dim dsMeas_Loc As New DataSet
        Dim ds_reset_dataset As New DataSet

        ' Fill handles a closed connection on its own, but BeginTransaction below needs an open
        ' one, so callers pass the connection already open.
        sdaMeas_Loc.Fill(dsMeas_Loc, "Meas_Loc")
        ' With no matching asset_msgs rows, nothing is deleted and no transaction is started.
        If dsMeas_Loc.Tables(0).Rows.Count > 0 Then
            sWhere_Clause = ""
            For iParameterIdx = 0 To dsMeas_Loc.Tables(0).Rows.Count - 1
                ' Example: rows a and b build 'a','b', with each value quoted and a comma only
                ' between values, giving 'delete from messages where UUID in ('a','b')'.
                sWhere_Clause = sWhere_Clause & "'" & dsMeas_Loc.Tables(0).Rows(iParameterIdx).Item("msg_UUID").ToString & "'"
                If iParameterIdx < dsMeas_Loc.Tables(0).Rows.Count - 1 Then
                    sWhere_Clause = sWhere_Clause & ","
                End If
            Next

            sDelete_SQL = "delete from messages where UUID in (" & sWhere_Clause & ")"

            oTransaction = sql_connection.BeginTransaction()

            oCommand = New SqlClient.SqlCommand(sDelete_SQL, sql_connection)
            oCommand.CommandText = sDelete_SQL
            ' A command on a connection with a pending local transaction must be enlisted in that
            ' transaction, otherwise ExecuteNonQuery throws.
            oCommand.Transaction = oTransaction

            Try
                oCommand.ExecuteNonQuery()
                ' The commit happens only after the delete succeeds. Any error rolls back and is
                ' rethrown, and the transaction is disposed in every case.
                oTransaction.Commit()
            Catch
                oTransaction.Rollback()
                Throw
            Finally
                oTransaction.Dispose()
            End Try

        End If

    End Function

    ''' <summary>
    ''' Lists asset messages together with the segment the asset was on. A matching as_msg_on_sg row
    ''' must link the message, the asset and the segment. INSTALLED_ONLY adds a condition on the
    ''' installation period that reuses the date parameters.
    ''' </summary>
    Public Function q_belmemex_as_msg_with_sg_info_list(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sWhere_Clause As String = ""
        Dim iParameterIdx As Integer
        Dim sqlAdapter As New SqlClient.SqlDataAdapter

        Dim sErrText As String
        Dim sSqlReturnColumns As String
        Dim sWhere_as_installed As String = ""
        Dim bif_as_installed_only As Boolean = False
        Dim sqlCommand As New SqlClient.SqlCommand

        Dim wee_min_date As String = ""
        Dim wee_max_date As String = ""


        For iParameterIdx = 0 To UBound(sql_parameters)
            If sql_parameters(iParameterIdx, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(iParameterIdx, 0)))
                    Case "MIN_GMT_CREATED"
                        sWhere_Clause = sWhere_Clause & "messages.gmt_created >= @p" & iParameterIdx & " and "
                        ' Stores the parameter name, not the value, so that the installed-only
                        ' condition below can refer to the same bound date.
                        wee_min_date = "@p" & iParameterIdx
                        sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
                    Case "MAX_GMT_CREATED"
                        sWhere_Clause = sWhere_Clause & "messages.gmt_created <= @p" & iParameterIdx & " and "
                        wee_max_date = "@p" & iParameterIdx
                        sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
                    Case "INSTALLED_ONLY"
                        ' Late-bound conversion to Boolean. This name adds no where condition of
                        ' its own.
                        bif_as_installed_only = sql_parameters(iParameterIdx, 1)
                    ' All three asset keys filter asset_msgs, using the column name as given.
                    Case "ASSET_ORG_SITE", "ASSET_ID", "ASSET_UUID"
                        sWhere_Clause = sWhere_Clause & "asset_msgs." & sql_parameters(iParameterIdx, 0) & " = @p" & iParameterIdx & " and "
                        sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
                    Case "SEGMENT_SITE"
                        sWhere_Clause = sWhere_Clause & "segment_on_site.site_code = @p" & iParameterIdx & " and "
                        sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
                    Case "SEGMENT_UUID"
                        sWhere_Clause = sWhere_Clause & "asset_on_segment." & sql_parameters(iParameterIdx, 0) & " = @p" & iParameterIdx & " and "
                        sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
                    Case Else
                        sWhere_Clause = sWhere_Clause & "messages." & sql_parameters(iParameterIdx, 0) & " = @p" & iParameterIdx & " and "
                        sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
                End Select
            End If
        Next
        ' The where keyword is written in both branches below, so at least one filter must be
        ' non-blank.
        sWhere_Clause = ClsUtil.removeLastAndORInString(sWhere_Clause)
        sSqlReturnColumns = _clsDBGlobs.BuildSelectColumns(return_columns, "")
        sSql = "Select DISTINCT " & sSqlReturnColumns & " FROM asset " & _
        "INNER JOIN asset_msgs ON asset.UUID = asset_msgs.asset_UUID INNER JOIN messages "

        ' The as_msg_on_sg join matches on segment, message and asset together, so only pairings
        ' recorded in that table survive. segment_on_site stays a LEFT join.
        sSql = sSql & "             INNER JOIN ref_BelmeMex_msg_class ON messages.msg_class_id = ref_BelmeMex_msg_class.msg_class_id " & _
            "             INNER JOIN ref_BelmeMex_msg_type ON messages.msg_type_id = ref_BelmeMex_msg_type.msg_type_id " & _
            "             INNER JOIN agent ON messages.agent_uuid = agent.agent_uuid " & _
            "             INNER JOIN BelmeMex_agent ON agent.agent_uuid = BelmeMex_agent.agent_uuid " & _
            "ON asset_msgs.msg_UUID = messages.UUID " & _
            "INNER JOIN ref_BelmeMex_asset_type ON asset.as_db_site = ref_BelmeMex_asset_type.as_db_site AND asset.as_db_id= ref_BelmeMex_asset_type.as_db_id AND " & _
            "asset.as_type_code = ref_BelmeMex_asset_type.as_type_code " & _
            "INNER JOIN asset_on_segment ON asset.UUID = asset_on_segment.asset_UUID " & _
            "INNER JOIN health_level_type ON asset.lc_health_level_id = health_level_type.health_lev_type_code " & _
            "INNER JOIN segment ON segment.segment_uuid = asset_on_segment.segment_uuid " & _
            "INNER JOIN as_msg_on_sg ON asset_on_segment.segment_uuid = as_msg_on_sg.segment_uuid AND " & _
            "messages.UUID = as_msg_on_sg.msg_UUID AND asset_on_segment.asset_UUID = as_msg_on_sg.asset_UUID " & _
            "left join segment_on_site on segment.segment_UUID = segment_on_site.segment_UUID "

        If bif_as_installed_only = True Then
            ' Example: MIN_GMT_CREATED at row 0 and MAX_GMT_CREATED at row 1 give '(gmt_installed
            ' >= @p0 and gmt_removed is null) or (gmt_installed >= @p0 and gmt_removed <= @p1)'.
            ' In words, the asset was installed after the start and is either still installed or
            ' was removed by the end. Both dates must be supplied for this text to be complete.
            sSql = sSql & " where " & sWhere_Clause & " and ( (asset_on_segment.gmt_installed >= " & wee_min_date & " and asset_on_segment.gmt_removed is null) or  (asset_on_segment.gmt_installed >= " & wee_min_date & " and asset_on_segment.gmt_removed <= " & wee_max_date & "))"

        Else
            sSql = sSql & " where " & sWhere_Clause
        End If

        sSql = sSql & " order by asset.user_tag_ident"

        Try
            sqlCommand.CommandText = sSql
            sqlCommand.Connection = sql_connection
            sqlAdapter.SelectCommand = sqlCommand
            sqlAdapter.Fill(return_dataset, "q_belmemex_as_msg_with_sg_info_list")  ' bypassing the defined return table which is not needed.

            q_belmemex_as_msg_with_sg_info_list = return_dataset.Tables("q_belmemex_as_msg_with_sg_info_list").Rows.Count
        Catch ex As Exception
            ' The message is captured and the exception is rethrown with Throw, which keeps its
            ' stack trace.
            sErrText = ex.Message
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Lists messages of assets through asset_msgs and asset_on_segment, and excludes msg_type_id
    ''' 9, 10 and 11 when any condition is present. A MSG_TYPE_ID of exactly '8' is ORed with the
    ''' date range instead of being ANDed, so those messages pass whatever their creation time.
    ''' </summary>
    Public Function q_belmemex_asset_sync_msg_list(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sWhere_Asset As String = ""
        Dim sWhere_Msg_Type As String = ""
        ' for multi-date criteria
        Dim sWhere_Msg_Date As String = ""
        Dim iParameterIdx As Integer
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter


        For iParameterIdx = 0 To UBound(sql_parameters)
            If sql_parameters(iParameterIdx, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(iParameterIdx, 0)))
                    Case "MIN_GMT_CREATED"
                        sWhere_Msg_Date = sWhere_Msg_Date & "messages.gmt_created >= @p" & iParameterIdx & " and "
                        sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
                    Case "MAX_GMT_CREATED"
                        sWhere_Msg_Date = sWhere_Msg_Date & "messages.gmt_created <= @p" & iParameterIdx & " and "
                        sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
                    ' Other MSG_TYPE_ID values add no condition at all. The open parenthesis
                    ' written here is closed in the date range logic below.
                    Case "MSG_TYPE_ID"
                        If sql_parameters(iParameterIdx, 1) = "8" Then
                            sWhere_Msg_Type = sWhere_Msg_Type & " (messages." & sql_parameters(iParameterIdx, 0) & " = " & sql_parameters(iParameterIdx, 1)
                        End If

                    Case "SITE_CODE"
                        sWhere_Asset = sWhere_Asset & "segment_on_site.site_code = @p" & iParameterIdx & " and "
                        sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
                    Case "ASSET_ORG_SITE", "ASSET_ID", "ASSET_UUID"
                        sWhere_Asset = sWhere_Asset & "asset_on_segment." & sql_parameters(iParameterIdx, 0) & " = @p" & iParameterIdx & " and "
                        sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
                    Case Else
                        sWhere_Asset = sWhere_Asset & "messages." & sql_parameters(iParameterIdx, 0) & " = @p" & iParameterIdx & " and "
                        sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
                End Select
            End If
        Next

        ' date range logic
        If sWhere_Msg_Type <> "" Then
            ' Example: type 8 at row 0 and MIN_GMT_CREATED at row 1 give ' (messages.msg_type_id =
            ' 8 or (messages.gmt_created >= @p1)) and '. Without dates the group is simply closed,
            ' leaving no trailing connector. Without type 8, the dates form their own
            ' parenthesised group.
            If sWhere_Msg_Date <> "" Then
                sWhere_Asset = sWhere_Asset & sWhere_Msg_Type & " or (" & ClsUtil.removeLastAndORInString(sWhere_Msg_Date) & ")) and "
            Else
                sWhere_Asset = sWhere_Asset & sWhere_Msg_Type & ") "
            End If
        ElseIf sWhere_Msg_Date <> "" Then
            sWhere_Asset = sWhere_Asset & "(" & ClsUtil.removeLastAndORInString(sWhere_Msg_Date) & ") and "
        End If

        sSql = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM messages " & _
            " join asset_msgs on asset_msgs.msg_UUID=messages.UUID " & _
            " join asset_on_segment on asset_msgs.asset_UUID=asset_on_segment.asset_UUID " & _
            " left join segment_on_site on asset_on_segment.segment_UUID= segment_on_site.segment_UUID "
        If sWhere_Asset <> "" Then
            ' The type exclusion is appended only inside this branch, so with no conditions the
            ' query returns all linked messages.
            sSql = sSql & " where " & ClsUtil.removeLastAndORInString(sWhere_Asset) & " and messages.msg_type_id not in (9, 10, 11) "
        End If

        sqlCommand.CommandText = sSql
        sqlCommand.Connection = sql_connection
        sqlAdapter.SelectCommand = sqlCommand
        sqlAdapter.Fill(return_dataset, "q_belmemex_asset_sync_msg_list")  ' bypassing the defined return table which is not needed.

        q_belmemex_asset_sync_msg_list = return_dataset.Tables("q_belmemex_asset_sync_msg_list").Rows.Count

    End Function
    ''' <summary>
    ''' Counterpart query that reaches messages through as_schedule and asset_on_segment. When any
    ''' condition is present, it keeps only msg_type_id 9, 10 and 11, the types the sync list
    ''' excludes.
    ''' </summary>
    Public Function q_belmemex_asset_schedule_msg_list(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sWhere_Clause As String = ""
        Dim iParameterIdx As Integer
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter

        For iParameterIdx = 0 To UBound(sql_parameters)
            If sql_parameters(iParameterIdx, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(iParameterIdx, 0)))
                    Case "MIN_GMT_CREATED"
                        sWhere_Clause = sWhere_Clause & "messages.gmt_created >= @p" & iParameterIdx & " and "
                        sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
                    Case "MAX_GMT_CREATED"
                        sWhere_Clause = sWhere_Clause & "messages.gmt_created <= @p" & iParameterIdx & " and "
                        sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
                    Case "SITE_CODE"
                        sWhere_Clause = sWhere_Clause & "segment_on_site.site_code = @p" & iParameterIdx & " and "
                        sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
                    Case "ASSET_ORG_SITE", "ASSET_ID", "ASSET_UUID"
                        sWhere_Clause = sWhere_Clause & "asset_on_segment." & sql_parameters(iParameterIdx, 0) & " = @p" & iParameterIdx & " and "
                        sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
                    Case Else
                        sWhere_Clause = sWhere_Clause & "messages." & sql_parameters(iParameterIdx, 0) & " = @p" & iParameterIdx & " and "
                        sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
                End Select
            End If
        Next

        sSql = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM messages " & _
            " join as_schedule on as_schedule.msg_UUID=messages.UUID " & _
            " join asset_on_segment on as_schedule.asset_UUID=asset_on_segment.asset_UUID "
        If sWhere_Clause <> "" Then
            ' As in the sync list, the type restriction is attached only when a where clause
            ' exists.
            sSql = sSql & " where " & ClsUtil.removeLastAndORInString(sWhere_Clause) & " and messages.msg_type_id in (9, 10, 11) "
        End If

        sqlCommand.CommandText = sSql
        sqlCommand.Connection = sql_connection
        sqlAdapter.SelectCommand = sqlCommand
        sqlAdapter.Fill(return_dataset, "q_belmemex_asset_schedule_msg_list")  ' bypassing the defined return table which is not needed.

        q_belmemex_asset_schedule_msg_list = return_dataset.Tables("q_belmemex_asset_schedule_msg_list").Rows.Count

    End Function

    Public Function q_belmemex_datasync_asset_msg_list(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sWhere_Clause As String = ""
        Dim iParameterIdx As Integer
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter

        For iParameterIdx = 0 To UBound(sql_parameters)
            If sql_parameters(iParameterIdx, 1) <> "" Then
                sWhere_Clause = sWhere_Clause & " asset_msgs." & sql_parameters(iParameterIdx, 0) & " = @p" & iParameterIdx & " or "
                sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
            End If
        Next

        sSql = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM asset_msgs "
        If sWhere_Clause <> "" Then
            sSql = sSql & " where " & ClsUtil.removeLastAndORInString(sWhere_Clause)
        End If

        sqlCommand.CommandText = sSql
        sqlCommand.Connection = sql_connection
        sqlAdapter.SelectCommand = sqlCommand
        sqlAdapter.Fill(return_dataset, "q_belmemex_datasync_asset_msg_list")  ' bypassing the defined return table which is not needed.

        q_belmemex_datasync_asset_msg_list = return_dataset.Tables("q_belmemex_datasync_asset_msg_list").Rows.Count

    End Function

    ''' <summary>
    ''' The same OR-joined lookup, applied to messages columns.
    ''' </summary>
    Public Function q_belmemex_datasync_msg_list(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sWhere_Clause As String = ""
        Dim iParameterIdx As Integer
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter

        For iParameterIdx = 0 To UBound(sql_parameters)
            If sql_parameters(iParameterIdx, 1) <> "" Then
                sWhere_Clause = sWhere_Clause & " messages." & sql_parameters(iParameterIdx, 0) & " = @p" & iParameterIdx & " or "
                sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
            End If
        Next

        sSql = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM messages "
        If sWhere_Clause <> "" Then
            sSql = sSql & " where " & ClsUtil.removeLastAndORInString(sWhere_Clause)
        End If

        sqlCommand.CommandText = sSql
        sqlCommand.Connection = sql_connection
        sqlAdapter.SelectCommand = sqlCommand
        sqlAdapter.Fill(return_dataset, "q_belmemex_datasync_msg_list")  ' bypassing the defined return table which is not needed.

        q_belmemex_datasync_msg_list = return_dataset.Tables("q_belmemex_datasync_msg_list").Rows.Count

    End Function
    ''' <summary>
    ''' The same OR-joined lookup, applied to msg_num_data columns.
    ''' </summary>
    Public Function q_belmemex_datasync_msg_num_data_list(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sWhere_Clause As String = ""
        Dim iParameterIdx As Integer
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter

        For iParameterIdx = 0 To UBound(sql_parameters)
            If sql_parameters(iParameterIdx, 1) <> "" Then
                sWhere_Clause = sWhere_Clause & " msg_num_data." & sql_parameters(iParameterIdx, 0) & " = @p" & iParameterIdx & " or "
                sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
            End If
        Next

        sSql = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM msg_num_data "
        If sWhere_Clause <> "" Then
            sSql = sSql & " where " & ClsUtil.removeLastAndORInString(sWhere_Clause)
        End If

        sqlCommand.CommandText = sSql
        sqlCommand.Connection = sql_connection
        sqlAdapter.SelectCommand = sqlCommand
        sqlAdapter.Fill(return_dataset, "q_belmemex_datasync_msg_num_data_list")  ' bypassing the defined return table which is not needed.

        q_belmemex_datasync_msg_num_data_list = return_dataset.Tables("q_belmemex_datasync_msg_num_data_list").Rows.Count

    End Function
    ''' <summary>
    ''' The same OR-joined lookup, applied to msg_chr_data columns.
    ''' </summary>
    Public Function q_belmemex_datasync_msg_chr_data_list(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sWhere_Clause As String = ""
        Dim iParameterIdx As Integer
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter

        For iParameterIdx = 0 To UBound(sql_parameters)
            If sql_parameters(iParameterIdx, 1) <> "" Then
                sWhere_Clause = sWhere_Clause & " msg_chr_data." & sql_parameters(iParameterIdx, 0) & " = @p" & iParameterIdx & " or "
                sqlCommand.Parameters.AddWithValue("@p" & iParameterIdx, sql_parameters(iParameterIdx, 1))
            End If
        Next

        sSql = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM msg_chr_data "
        If sWhere_Clause <> "" Then
            sSql = sSql & " where " & ClsUtil.removeLastAndORInString(sWhere_Clause)
        End If

        sqlCommand.CommandText = sSql
        sqlCommand.Connection = sql_connection
        sqlAdapter.SelectCommand = sqlCommand
        sqlAdapter.Fill(return_dataset, "q_belmemex_datasync_msg_chr_data_list")  ' bypassing the defined return table which is not needed.

        q_belmemex_datasync_msg_chr_data_list = return_dataset.Tables("q_belmemex_datasync_msg_chr_data_list").Rows.Count

    End Function


    ''' <summary>
    ''' Deletes messages whose UUIDs appear in channel_msgs rows matching the filters, as one DELETE
    ''' with a subquery inside a transaction. With no non-blank filter the subquery has no where, so
    ''' every message referenced by any channel_msgs row is deleted. No value is assigned to the
    ''' function name, so it returns 0.
    ''' </summary>
    Public Function delete_channel_messages(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String
        Dim sWhere_Clause As String = ""
        Dim iParameterIdx As Integer

        Dim sDelete_SQL As String

        Dim oTransaction As SqlClient.SqlTransaction
        Dim oCommand As SqlClient.SqlCommand

        For iParameterIdx = 0 To UBound(sql_parameters)
            If sql_parameters(iParameterIdx, 1) <> "" Then
                ' Values are written as quoted literals with single quotes doubled, and the
                ' conditions are ANDed.
                sWhere_Clause = sWhere_Clause & "channel_msgs." & sql_parameters(iParameterIdx, 0) & " = '" & Replace(CStr(sql_parameters(iParameterIdx, 1)), "'", "''") & "' and "
            End If
        Next


        sSql = "SELECT msg_UUID as UUID from channel_msgs "
        If sWhere_Clause <> "" Then sSql = sSql & "  where " & ClsUtil.removeLastAndORInString(sWhere_Clause)

        ' The selection runs on the server as a subquery, so no UUID list is read into memory
        ' first.
        sDelete_SQL = "delete from messages where UUID in ( " & sSql & " )"

        ' BeginTransaction requires the connection to be open already, and the command is enlisted
        ' in the transaction before it runs.
        oTransaction = sql_connection.BeginTransaction()

        oCommand = New SqlClient.SqlCommand(sDelete_SQL, sql_connection)
        oCommand.CommandText = sDelete_SQL
        oCommand.Transaction = oTransaction

        Try
            oCommand.ExecuteNonQuery()
            oTransaction.Commit()
        Catch
            oTransaction.Rollback()
            Throw
        Finally
            oTransaction.Dispose()
        End Try

    End Function


    ''' <summary>
    ''' Lists event messages with names from the event type, message type, category, sub type, asset
    ''' and segment tables. These are LEFT joins, so events lacking those links still appear.
    ''' STRUCTURE_ONLY returns the shape without rows, COUNT_ONLY returns a count through
    ''' GetCountOnly, MAX_RETURN_RESULTS adds TOP, and STARTING_ROW_INDEX and ENDING_ROW_INDEX page
    ''' through the newest-first order.
    ''' </summary>
    Public Function q_belmemex_event_msg_list(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSql As String = ""
        Dim sWhere_Clause As String = ""
        Dim lsWhere_asset_seg As String = ""
        Dim i_idx As Integer
        Dim sqlCommand As New SqlClient.SqlCommand
        Dim sqlAdapter As New SqlClient.SqlDataAdapter
        Dim bStructure_Only, bCounting_Only As Boolean

        Dim sSelectTopN As String = ""
        Dim sEventClause As String = ""

        bStructure_Only = False    'default value is to return the docs.

        Dim iCount As Integer = 0
        Dim iReturnValue As Long = 0

        bCounting_Only = False

        Dim bUseFilterRange As Boolean = False
        Dim sRowIndexStatement As String = ""
        ' With a row index range, only the rows of that range among those that meet the
        ' selected filters are returned.

        For i_idx = 0 To UBound(sql_parameters)
            If sql_parameters(i_idx, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(i_idx, 0)))
                    Case "MIN_GMT_CREATED"
                        ' Values are written as quoted literals with quotes doubled. The date
                        ' bounds apply to gmt_event, although the names say gmt_created.
                        sWhere_Clause = sWhere_Clause & "event_message.gmt_event >= '" & Replace(CStr(sql_parameters(i_idx, 1)), "'", "''") & "' and "
                    Case "MAX_GMT_CREATED"
                        sWhere_Clause = sWhere_Clause & "event_message.gmt_event <= '" & Replace(CStr(sql_parameters(i_idx, 1)), "'", "''") & "' and "
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(i_idx, 1) = 1 Then
                            bStructure_Only = True
                        End If
                    Case "COUNT_ONLY"
                        If sql_parameters(i_idx, 1) = 1 Then
                            bCounting_Only = True
                        End If
                    Case "UUID_LIST"
                        ' UUID_LIST is written into the IN list as given, so the caller supplies
                        ' values that are already quoted and comma-separated.
                        sWhere_Clause = sWhere_Clause & "event_message.uuid in (" & sql_parameters(i_idx, 1) & ") and "
                    Case "MAX_RETURN_RESULTS"
                        ' CLng turns the value into a whole number before it enters the text, so
                        ' non-numeric input throws. Example: '50' gives ' top 50 '.
                        sSelectTopN = " top " & CLng(sql_parameters(i_idx, 1)) & " "
                    Case "STARTING_ROW_INDEX"
                        bUseFilterRange = True
                        ' Each bound adds to the outer filter on t.row_index and also switches on
                        ' the paging wrapper.
                        sRowIndexStatement = sRowIndexStatement & " t.row_index>=" & CLng(sql_parameters(i_idx, 1)) & " and "
                    Case "ENDING_ROW_INDEX"
                        bUseFilterRange = True
                        sRowIndexStatement = sRowIndexStatement & " t.row_index<=" & CLng(sql_parameters(i_idx, 1)) & " and "
                    Case "EAM_UUID"
                        ' EAM_UUID and SEGMENT_UUID are assigned, not appended, so a repeated name
                        ' keeps only its last value. The two are later ORed together in one group.
                        sEventClause = "event_message.eam_uuid = '" & Replace(CStr(sql_parameters(i_idx, 1)), "'", "''") & "' or "
                    Case "SEGMENT_UUID"
                        ' conditions the segment to a given uuid.
                        lsWhere_asset_seg = "event_message.segment_uuid = '" & Replace(CStr(sql_parameters(i_idx, 1)), "'", "''") & "' or "
                    Case Else
                        sWhere_Clause = sWhere_Clause & "event_message." & sql_parameters(i_idx, 0) & " = '" & Replace(CStr(sql_parameters(i_idx, 1)), "'", "''") & "' and "
                End Select
            End If
        Next


        ' Paging wraps the query as a derived table named t, so the outer query can filter on the
        ' computed row_index.
        If bUseFilterRange Then sSql = "Select * from ("

        sSql = sSql & " Select " & sSelectTopN
        ' ROW_NUMBER numbers the rows newest first by gmt_event. When TOP is also set, it limits
        ' the rows inside t before the outer range filter applies.
        If bUseFilterRange Then sSql = sSql & " row_index=ROW_NUMBER() OVER(ORDER BY gmt_event desc) , "
        sSql = sSql & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        ' The LEFT joins for event type and event message type return the names of the event type and message type.
        sSql = sSql & " FROM event_message LEFT JOIN ref_BelmeMex_event_type on event_message.event_type_UUID = ref_BelmeMex_event_type.UUID LEFT JOIN ref_BelmeMex_event_message_type on event_message.event_message_type_id = ref_BelmeMex_event_message_type.event_message_type_id LEFT JOIN ref_BelmeMex_event_category_type on ref_BelmeMex_event_message_type.category_type_id = ref_BelmeMex_event_category_type.category_type_id LEFT JOIN ref_BelmeMex_event_sub_type on ref_BelmeMex_event_message_type.sub_type_id = ref_BelmeMex_event_sub_type.sub_type_id LEFT JOIN asset on event_message.asset_uuid = asset.uuid LEFT JOIN segment on event_message.segment_uuid = segment.segment_uuid "
        ' Structure-only mode ignores the filters and matches no rows, leaving just the columns.
        If bStructure_Only Then
            sSql = sSql & " where 1=2"          ' the objective here is not to return any records
        Else
            If sWhere_Clause <> "" Then
                sSql = sSql & " where " & ClsUtil.removeLastAndORInString(sWhere_Clause)
            End If

            If sEventClause <> "" Or lsWhere_asset_seg <> "" Then
                ' The lowercase 'where' test tells whether filters already opened a where clause,
                ' which decides between where and and for the EAM/segment group. Example: EAM_UUID
                ' e and SEGMENT_UUID s give ' (event_message.eam_uuid = 'e' or
                ' event_message.segment_uuid = 's')'.
                If sSql.Contains("where") = False Then
                    sSql = sSql & " where "
                Else
                    sSql = sSql & " and "
                End If
                sSql = sSql & " (" & ClsUtil.removeLastAndORInString(sEventClause & lsWhere_asset_seg) & ")"
            End If
        End If
        If bUseFilterRange Then
            ' ORDER BY goes outside the derived table, since SQL Server does not allow ORDER BY in
            ' a derived table without TOP. Example: STARTING_ROW_INDEX 11 and ENDING_ROW_INDEX 20
            ' return the eleventh to twentieth newest rows.
            sSql = sSql & ") t "
            If sRowIndexStatement <> "" Then sSql = sSql & " where " & ClsUtil.removeLastAndORInString(sRowIndexStatement)
            sSql = sSql & " order by t.row_index asc"
        Else
            sSql = sSql & " order by event_message.gmt_event desc"
        End If

        If bCounting_Only = True Then
            ' Count mode hands the finished text, including its ORDER BY, to GetCountOnly with
            ' False, and returns that result without filling return_dataset.
            iCount = _clsDBGlobs.GetCountOnly(sql_connection, sSql, False, iReturnValue)
            q_belmemex_event_msg_list = iCount
            Exit Function
        Else

            sqlCommand.CommandText = sSql
            sqlCommand.Connection = sql_connection
            sqlAdapter.SelectCommand = sqlCommand
            sqlAdapter.Fill(return_dataset, "q_belmemex_event_msg_list")
        End If

        q_belmemex_event_msg_list = return_dataset.Tables("q_belmemex_event_msg_list").Rows.Count
    End Function

End Class
End Namespace
