' Builds and runs SELECT queries over the site, site_type, site_database, enterprise,
' enterprise_type, db_info and site_event tables, loading rows into a DataSet the caller passes in
' or returning a count. The methods that filter share one pattern. They walk a two-column array of
' key/value pairs and treat a few keys, such as COUNT_ONLY, as switches. Other non-empty pairs
' become equality filters, each built from a bracket-quoted column name and a literal with its
' quotes doubled. Select lists come from BuildSelectColumns on the shared clsDBGlobals instance,
' and count queries go through its GetCountOnly. Every method ending in _tmp adds WHERE 1 = 2, so
' Fill creates an empty table that carries only the result's columns.
Namespace PDL
Public Class clsDBSiteQrys
    ''' <summary>
    ''' One helper instance for each clsDBSiteQrys object, used by every method here to build column
    ''' lists and run count queries.
    ''' </summary>
    Private _clsDBGlobs As New clsDBGlobals

    ''' <summary>
    ''' Makes a caller-supplied, possibly dotted column name usable inside SQL text by bracketing
    ''' each part, since parameter keys are pasted straight into WHERE clauses.
    ''' </summary>
    Private Function QuoteColumnName(column_name As Object) As String
        ' Splitting on dots keeps a qualifier separate from its column; for example "user_count .
        ' users" becomes "[user_count].[users]" after each part is trimmed and wrapped.
        Dim parts() As String = CStr(column_name).Split("."c)
        For j As Integer = 0 To parts.GetUpperBound(0)
            ' Doubling a closing bracket keeps it inside the quoted name, so "a]b" becomes
            ' "[a]]b]" and cannot end the identifier early.
            parts(j) = "[" & Replace(Trim(parts(j)), "]", "]]") & "]"
        Next j
        Return String.Join(".", parts)
    End Function
#Region "BEGIN SITE FUNCTIONS"
    ''' <summary>
    ''' Returns either a count or the number of rows in the dataset's first table after filling a
    ''' "site" table. The key COUNT_ONLY switches to a count query, ACTIVE_ONLY adds rstat_type_code
    ''' = 1, and any other key filters a site column by equality.
    ''' </summary>
    Public Function q_belmemex_site(sql_connection As SqlClient.SqlConnection, sql_parameters(,) As Object, return_columns(,) As Object, Optional return_dataset As DataSet = Nothing) As Integer
        Dim this_criteria As String
        Dim comman_string As String = ""
        Dim sql_string As String
        Dim i As Integer
        Dim bCountOnly As Boolean
        Dim bActiveOnly As Boolean = False
        Dim sql_command As New SqlClient.SqlCommand
        Dim sql_adapter As New SqlClient.SqlDataAdapter

        For i = 0 To sql_parameters.GetUpperBound(0)
            ' Pairs whose value is empty are skipped entirely; under late binding a Nothing value
            ' also compares equal to "", so unset slots in the array add no filter.
            If sql_parameters(i, 1) <> "" Then
                this_criteria = UCase(RTrim(sql_parameters(i, 0)))
                If this_criteria = "COUNT_ONLY" Then
                    ' The late-bound comparison accepts the number 1 or the text "1"; any other
                    ' value leaves the switch off.
                    If sql_parameters(i, 1) = 1 Then bCountOnly = True
                ElseIf this_criteria = "ACTIVE_ONLY" Then
                    If sql_parameters(i, 1) = 1 Then bActiveOnly = True
                Else
                    ' Every filter is written with a trailing " and " so pairs can be chained. For
                    ' ("site_code", "O'Hara") this appends site.[site_code] ='O''Hara' and .
                    comman_string = comman_string & "site." & QuoteColumnName(sql_parameters(i, 0)) & " ='" & Replace(CStr(sql_parameters(i, 1)), "'", "''") & "' and "
                End If
            End If
        Next i

        If bCountOnly Then
            sql_string = "Select count(*) from site"
        Else
            sql_string = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM site"
        End If
        If comman_string <> "" Then
            ' The chained criteria text, which still ends in " and ", is passed through
            ' ClsUtil.removeLastAndORInString before it is appended. With site_code A1 and
            ' ACTIVE_ONLY 1 the query ends up as where site.[site_code] ='A1' and
            ' site.rstat_type_code = 1.
            sql_string &= " where " & ClsUtil.removeLastAndORInString(comman_string)
            If bActiveOnly Then sql_string &= " and site.rstat_type_code = 1"
        Else
            If bActiveOnly Then sql_string &= " where site.rstat_type_code = 1"
        End If
        If bCountOnly Then
            ' The count comes from GetCountOnly running the built text, so no dataset is needed on
            ' this path.
            Return _clsDBGlobs.GetCountOnly(sql_connection, sql_string, False, 0L)
        Else

            sql_command.CommandText = sql_string
            sql_command.Connection = sql_connection
            sql_adapter.SelectCommand = sql_command
            ' Fill requires a dataset on this path, even though the parameter is optional.
            sql_adapter.Fill(return_dataset, "site")
            ' Counts the rows of Tables(0), which is the new "site" table only when the dataset
            ' held no table before the call.
            Return return_dataset.Tables(0).Rows.Count
        End If

    End Function
    ''' <summary>
    ''' Fills "site_type" with the requested columns, sorted by name. The parameter array is not
    ''' read, and the return value is the unassigned return_code, so it is always 0.
    ''' </summary>
    Public Function q_belmemex_site_type_list(sql_connection As SqlClient.SqlConnection, sql_parameters(,) As Object, return_columns(,) As Object, Optional return_dataset As DataSet = Nothing) As Integer
        Dim return_code As Integer
        Dim sql_string As String

        Dim sql_command As New SqlClient.SqlCommand
        Dim sql_adapter As New SqlClient.SqlDataAdapter
        sql_string = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM site_type order by name"

        sql_command.CommandText = sql_string
        sql_command.Connection = sql_connection
        sql_adapter.SelectCommand = sql_command
        sql_adapter.Fill(return_dataset, "site_type")
        Return return_code

    End Function
    ''' <summary>
    ''' Creates an empty "site_type_tmp" table that holds only the columns named in return_columns;
    ''' WHERE 1 = 2 guarantees no rows. Returns 0.
    ''' </summary>
    Public Function q_belmemex_site_type_tmp(sql_connection As SqlClient.SqlConnection, sql_parameters(,) As Object, return_columns(,) As Object, Optional return_dataset As DataSet = Nothing) As Integer
        Dim return_code As Integer
        Dim sql_string As String

        Dim sql_command As New SqlClient.SqlCommand
        Dim sql_adapter As New SqlClient.SqlDataAdapter
        sql_string = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM site_type where 1 = 2"

        sql_command.CommandText = sql_string
        sql_command.Connection = sql_connection
        sql_adapter.SelectCommand = sql_command
        sql_adapter.Fill(return_dataset, "site_type_tmp")

        Return return_code

    End Function

    ''' <summary>
    ''' Fills "site_database" sorted by name and ignores sql_parameters. It returns 0 rather than a
    ''' row count.
    ''' </summary>
    Public Function q_belmemex_site_database_list(sql_connection As SqlClient.SqlConnection, sql_parameters(,) As Object, return_columns(,) As Object, Optional return_dataset As DataSet = Nothing) As Integer
        Dim return_code As Integer
        Dim sql_string As String

        Dim sql_command As New SqlClient.SqlCommand
        Dim sql_adapter As New SqlClient.SqlDataAdapter
        sql_string = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM site_database order by name"

        sql_command.CommandText = sql_string
        sql_command.Connection = sql_connection
        sql_adapter.SelectCommand = sql_command
        sql_adapter.Fill(return_dataset, "site_database")
        Return return_code

    End Function

    ''' <summary>
    ''' SELECT * with WHERE 1 = 2 yields an empty "site_database_tmp" table with every column of
    ''' site_database; return_columns is not used. Returns 0.
    ''' </summary>
    Public Function q_belmemex_site_database_tmp(sql_connection As SqlClient.SqlConnection, sql_parameters(,) As Object, return_columns(,) As Object, Optional return_dataset As DataSet = Nothing) As Integer
        Dim return_code As Integer
        Dim sql_string As String

        Dim sql_command As New SqlClient.SqlCommand
        Dim sql_adapter As New SqlClient.SqlDataAdapter
        sql_string = "SELECT * FROM site_database where 1 = 2"

        sql_command.CommandText = sql_string
        sql_command.Connection = sql_connection
        sql_adapter.SelectCommand = sql_command
        sql_adapter.Fill(return_dataset, "site_database_tmp")
        Return return_code

    End Function

    ''' <summary>
    ''' Works like q_belmemex_site, but the criteria are appended as written, with their trailing "
    ''' and ", and a status condition always completes them.
    ''' </summary>
    Public Function query_site(sql_connection As SqlClient.SqlConnection, sql_parameters(,) As Object, return_columns(,) As Object, Optional return_dataset As DataSet = Nothing) As Integer
        Dim this_criteria As String
        Dim comman_string As String = ""
        Dim sql_string As String
        Dim i As Integer
        Dim bCountOnly As Boolean
        Dim bActiveOnly As Boolean = False
        Dim sql_command As New SqlClient.SqlCommand
        Dim sql_adapter As New SqlClient.SqlDataAdapter

        For i = 0 To sql_parameters.GetUpperBound(0)
            If sql_parameters(i, 1) <> "" Then
                this_criteria = UCase(RTrim(sql_parameters(i, 0)))
                If this_criteria = "COUNT_ONLY" Then
                    If sql_parameters(i, 1) = 1 Then bCountOnly = True
                ElseIf this_criteria = "ACTIVE_ONLY" Then
                    If sql_parameters(i, 1) = 1 Then bActiveOnly = True
                Else
                    comman_string = comman_string & "site." & QuoteColumnName(sql_parameters(i, 0)) & " ='" & Replace(CStr(sql_parameters(i, 1)), "'", "''") & "' and "
                End If
            End If
        Next i

        If bCountOnly Then
            sql_string = "Select count(*) from site"
        Else
            sql_string = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM site"
        End If
        If comman_string <> "" Then
            ' The criteria end in " and ", so the status condition added next supplies the final
            ' operand.
            sql_string &= " where " & comman_string
            If bActiveOnly Then
                sql_string &= " site.rstat_type_code = 1"
            Else
                ' Without ACTIVE_ONLY, a filtered query keeps only rows whose status is 1 or 2.
                ' For name O'Hara this gives where site.[name] ='O''Hara' and
                ' (site.rstat_type_code = 1 or site.rstat_type_code = 2).
                sql_string &= " (site.rstat_type_code = 1 or site.rstat_type_code = 2)"
            End If
        Else
            ' When no column filter is given, statuses are restricted only by ACTIVE_ONLY;
            ' otherwise rows of every status are returned.
            If bActiveOnly Then sql_string &= " where site.rstat_type_code = 1"
        End If
        If bCountOnly Then
            Return _clsDBGlobs.GetCountOnly(sql_connection, sql_string, False, 0L)
        Else

            sql_command.CommandText = sql_string
            sql_command.Connection = sql_connection
            sql_adapter.SelectCommand = sql_command
            sql_adapter.Fill(return_dataset, "site")
            Return return_dataset.Tables(0).Rows.Count
        End If

    End Function
    ''' <summary>
    ''' Ignores both arrays and always builds the schema-only copy of site.
    ''' </summary>
    Public Function q_belmemex_site_tmp(sql_connection As SqlClient.SqlConnection, sql_parameters(,) As Object, return_columns(,) As Object, Optional return_dataset As DataSet = Nothing) As Integer
        Dim sql_string As String

        Dim sql_command As New SqlClient.SqlCommand
        Dim sql_adapter As New SqlClient.SqlDataAdapter

        ' Returns 0 rows every time. The table is named "q_belmemex_site_tmp", not "site", so it can
        ' sit beside a filled "site" table in the same dataset.
        sql_string = "Select * from site where 1 = 2"

        sql_command.CommandText = sql_string
        sql_command.Connection = sql_connection
        sql_adapter.SelectCommand = sql_command
        sql_adapter.Fill(return_dataset, "q_belmemex_site_tmp")
        ' Counting by table name returns that table's 0 rows no matter which tables the dataset
        ' already holds.
        Return return_dataset.Tables("q_belmemex_site_tmp").Rows.Count

    End Function
    ''' <summary>
    ''' Always queries count(site_code), with optional equality filters. Without COUNT_ONLY the
    ''' single aggregate row goes into a "site" table and the return is the row count of Tables(0),
    ''' while the count itself sits in that row. With COUNT_ONLY the count is returned directly.
    ''' </summary>
    Public Function q_belmemex_site_count(sql_connection As SqlClient.SqlConnection, sql_parameters(,) As Object, return_columns(,) As Object, Optional return_dataset As DataSet = Nothing) As Integer
        Dim sql_string As String
        Dim this_criteria As String = ""
        Dim i As Integer
        Dim return_code As Integer
        Dim bCountOnly As Boolean
        Dim sql_command As New SqlClient.SqlCommand
        Dim sql_adapter As New SqlClient.SqlDataAdapter

        Try

            For i = 0 To sql_parameters.GetUpperBound(0)
                If sql_parameters(i, 1) <> "" Then
                    If UCase(RTrim(sql_parameters(i, 0))) = "COUNT_ONLY" Then
                        If sql_parameters(i, 1) = 1 Then bCountOnly = True
                    Else

                        this_criteria = this_criteria & "site." & QuoteColumnName(sql_parameters(i, 0)) & " ='" & Replace(CStr(sql_parameters(i, 1)), "'", "''") & "' and "
                    End If
                End If
            Next i

            ' count(site_code) skips rows whose site_code is NULL, unlike count(*) in
            ' q_belmemex_site. The return_columns array is not used.
            sql_string = "SELECT count(site_code) FROM site"
            If this_criteria <> "" Then
                sql_string = sql_string & " where " & ClsUtil.removeLastAndORInString(this_criteria)
            End If

            If Not bCountOnly Then
                sql_command.CommandText = sql_string
                sql_command.Connection = sql_connection
                sql_adapter.SelectCommand = sql_command
                sql_adapter.Fill(return_dataset, "site")
                Return return_dataset.Tables(0).Rows.Count
            Else
                return_code = _clsDBGlobs.GetCountOnly(sql_connection, sql_string, False, 0L)
                Return return_code
            End If
        Catch ex As Exception
            ' Any failure in building or running the query reaches the caller as the same
            ' exception object.
            Throw (ex)

        End Try

    End Function
    ''' <summary>
    ''' The enterprise counterpart of q_belmemex_site_count. It applies the same filter loop to
    ''' enterprise columns and counts enterprise_id, and a non-count call puts the one-row aggregate
    ''' into an "enterprise" table.
    ''' </summary>
    Public Function q_belmemex_enterprise_count(sql_connection As SqlClient.SqlConnection, sql_parameters(,) As Object, return_columns(,) As Object, Optional return_dataset As DataSet = Nothing) As Integer
        Dim sql_string As String
        Dim this_criteria As String = ""
        Dim i As Integer
        Dim return_code As Integer
        Dim bCountOnly As Boolean
        Dim sql_command As New SqlClient.SqlCommand
        Dim sql_adapter As New SqlClient.SqlDataAdapter

        Try

            For i = 0 To sql_parameters.GetUpperBound(0)
                If sql_parameters(i, 1) <> "" Then
                    If UCase(RTrim(sql_parameters(i, 0))) = "COUNT_ONLY" Then
                        If sql_parameters(i, 1) = 1 Then bCountOnly = True
                    Else

                        this_criteria = this_criteria & "enterprise." & QuoteColumnName(sql_parameters(i, 0)) & " ='" & Replace(CStr(sql_parameters(i, 1)), "'", "''") & "' and "
                    End If
                End If
            Next i

            sql_string = "SELECT count(enterprise_id) FROM enterprise"
            If this_criteria <> "" Then
                sql_string = sql_string & " where " & ClsUtil.removeLastAndORInString(this_criteria)
            End If

            If Not bCountOnly Then
                sql_command.CommandText = sql_string
                sql_command.Connection = sql_connection
                sql_adapter.SelectCommand = sql_command
                sql_adapter.Fill(return_dataset, "enterprise")
                Return return_dataset.Tables(0).Rows.Count
            Else
                return_code = _clsDBGlobs.GetCountOnly(sql_connection, sql_string, False, 0L)
                Return return_code
            End If
        Catch ex As Exception
            Throw (ex)

        End Try

    End Function
    ''' <summary>
    ''' Selects enterprise rows or counts them; only COUNT_ONLY is a switch here. Any other key,
    ''' including ACTIVE_ONLY, becomes an enterprise column filter.
    ''' </summary>
    Public Function q_belmemex_enterprise(sql_connection As SqlClient.SqlConnection, sql_parameters(,) As Object, return_columns(,) As Object, Optional return_dataset As DataSet = Nothing) As Integer
        Dim sql_string As String
        Dim this_criteria As String = ""
        Dim i As Integer
        Dim return_code As Integer
        Dim bCountOnly As Boolean
        Dim sql_command As New SqlClient.SqlCommand
        Dim sql_adapter As New SqlClient.SqlDataAdapter

        Try

            For i = 0 To sql_parameters.GetUpperBound(0)
                If sql_parameters(i, 1) <> "" Then
                    If UCase(RTrim(sql_parameters(i, 0))) = "COUNT_ONLY" Then
                        If sql_parameters(i, 1) = 1 Then bCountOnly = True
                    Else

                        this_criteria = this_criteria & "enterprise." & QuoteColumnName(sql_parameters(i, 0)) & " ='" & Replace(CStr(sql_parameters(i, 1)), "'", "''") & "' and "
                    End If
                End If
            Next i

            ' The count query and the column query take the same WHERE clause, so the count
            ' matches the rows a fill with the same parameters would load.
            If bCountOnly Then
                sql_string = "Select count(*) from enterprise"
            Else
                sql_string = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM enterprise"
            End If
            If this_criteria <> "" Then
                sql_string = sql_string & " where " & ClsUtil.removeLastAndORInString(this_criteria)
            End If

            If Not bCountOnly Then
                sql_command.CommandText = sql_string
                sql_command.Connection = sql_connection
                sql_adapter.SelectCommand = sql_command
                sql_adapter.Fill(return_dataset, "enterprise")
                Return return_dataset.Tables(0).Rows.Count
            Else
                return_code = _clsDBGlobs.GetCountOnly(sql_connection, sql_string, False, 0L)
                Return return_code
            End If
        Catch ex As Exception
            Throw (ex)

        End Try

    End Function
    ''' <summary>
    ''' Creates an empty "enterprise_tmp" table with all enterprise columns. Returns the row count
    ''' of the dataset's first table, which is 0 when that table is the new one.
    ''' </summary>
    Public Function q_belmemex_enterprise_tmp(sql_connection As SqlClient.SqlConnection, sql_parameters(,) As Object, return_columns(,) As Object, Optional return_dataset As DataSet = Nothing) As Integer
        Dim sql_string As String

        Dim sql_command As New SqlClient.SqlCommand
        Dim sql_adapter As New SqlClient.SqlDataAdapter
        Try

            sql_string = "SELECT * FROM enterprise where 1 = 2"

            sql_command.CommandText = sql_string
            sql_command.Connection = sql_connection
            sql_adapter.SelectCommand = sql_command
            sql_adapter.Fill(return_dataset, "enterprise_tmp")
            Return return_dataset.Tables(0).Rows.Count

        Catch ex As Exception
            Throw (ex)

        End Try

    End Function
    ''' <summary>
    ''' Selects or counts enterprise_type rows with optional equality filters. Only the non-count
    ''' path sorts its rows.
    ''' </summary>
    Public Function q_belmemex_enterprise_type_list(sql_connection As SqlClient.SqlConnection, sql_parameters(,) As Object, return_columns(,) As Object, Optional return_dataset As DataSet = Nothing) As Integer
        Dim sql_string As String
        Dim this_criteria As String = ""
        Dim i As Integer
        Dim return_code As Integer
        Dim bCountOnly As Boolean
        Dim sql_command As New SqlClient.SqlCommand
        Dim sql_adapter As New SqlClient.SqlDataAdapter

        Try

            For i = 0 To sql_parameters.GetUpperBound(0)
                If sql_parameters(i, 1) <> "" Then
                    If UCase(RTrim(sql_parameters(i, 0))) = "COUNT_ONLY" Then
                        If sql_parameters(i, 1) = 1 Then bCountOnly = True
                    Else

                        this_criteria = this_criteria & "enterprise_type." & QuoteColumnName(sql_parameters(i, 0)) & " ='" & Replace(CStr(sql_parameters(i, 1)), "'", "''") & "' and "
                    End If
                End If
            Next i

            If bCountOnly Then
                sql_string = "Select count(*) from enterprise_type"
            Else
                sql_string = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM enterprise_type "
            End If
            If this_criteria <> "" Then
                sql_string = sql_string & " where " & ClsUtil.removeLastAndORInString(this_criteria)
            End If
            If Not bCountOnly Then
                ' ORDER BY is added only after the count branch is ruled out, because SQL Server
                ' rejects ordering a bare count(*) by a column outside an aggregate or GROUP BY.
                sql_string = sql_string & " order by name "

                sql_command.CommandText = sql_string
                sql_command.Connection = sql_connection
                sql_adapter.SelectCommand = sql_command
                sql_adapter.Fill(return_dataset, "enterprise_type")
                Return return_dataset.Tables(0).Rows.Count
            Else
                return_code = _clsDBGlobs.GetCountOnly(sql_connection, sql_string, False, 0L)
                Return return_code
            End If
        Catch ex As Exception
            Throw (ex)

        End Try

    End Function

    ''' <summary>
    ''' Fills "db_info" with the requested columns and returns 0; sql_parameters is not read.
    ''' </summary>
    Public Function q_belmemex_db_info(sql_connection As SqlClient.SqlConnection, sql_parameters(,) As Object, return_columns(,) As Object, Optional return_dataset As DataSet = Nothing) As Integer
        Dim return_code As Integer
        Dim sql_string As String

        Dim sql_command As New SqlClient.SqlCommand
        Dim sql_adapter As New SqlClient.SqlDataAdapter
        ' Rows whose version_id is '-1' or '0' are left out. This query is the same as the one in
        ' q_belmemex_db_version.
        sql_string = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM db_info where (version_id<>'-1' and version_id<>'0')"

        sql_command.CommandText = sql_string
        sql_command.Connection = sql_connection
        sql_adapter.SelectCommand = sql_command
        sql_adapter.Fill(return_dataset, "db_info")
        Return return_code

    End Function
    ''' <summary>
    ''' Writes to the same "db_info" table name as q_belmemex_db_info, so calling both on one
    ''' dataset makes Fill add rows to the existing table rather than create a second one.
    ''' </summary>
    Public Function q_belmemex_db_version(sql_connection As SqlClient.SqlConnection, sql_parameters(,) As Object, return_columns(,) As Object, Optional return_dataset As DataSet = Nothing) As Integer
        Dim return_code As Integer
        Dim sql_string As String

        Dim sql_command As New SqlClient.SqlCommand
        Dim sql_adapter As New SqlClient.SqlDataAdapter
        sql_string = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM db_info where (version_id<>'-1' and version_id<>'0')"

        sql_command.CommandText = sql_string
        sql_command.Connection = sql_connection
        sql_adapter.SelectCommand = sql_command
        sql_adapter.Fill(return_dataset, "db_info")
        Return return_code

    End Function

    ''' <summary>
    ''' Creates an empty "db_info_tmp" table with all db_info columns and returns 0.
    ''' </summary>
    Public Function q_belmemex_db_info_tmp(sql_connection As SqlClient.SqlConnection, sql_parameters(,) As Object, return_columns(,) As Object, Optional return_dataset As DataSet = Nothing) As Integer
        Dim return_code As Integer
        Dim sql_string As String

        Dim sql_command As New SqlClient.SqlCommand
        Dim sql_adapter As New SqlClient.SqlDataAdapter
        sql_string = "SELECT * FROM db_info where 1 = 2"

        sql_command.CommandText = sql_string
        sql_command.Connection = sql_connection
        sql_adapter.SelectCommand = sql_command
        sql_adapter.Fill(return_dataset, "db_info_tmp")
        Return return_code

    End Function

    ''' <summary>
    ''' Lists sites with the number of agents and groups attached to each, or counts those sites
    ''' when COUNT_ONLY is 1. RSTAT_TYPE_CODE and INCLUDE_TESTERS are special keys, and other keys
    ''' filter by equality.
    ''' </summary>
    Public Function q_belmemex_agents_and_groups_on_site(sql_connection As SqlClient.SqlConnection, sql_parameters(,) As Object, return_columns(,) As Object, Optional return_dataset As DataSet = Nothing) As Integer
        ' get a list of all sites and their user and group counts
        Dim comman_string As String = ""
        Dim sql_string As String = ""
        Dim i As Integer
        Dim this_criteria As String
        Dim bCountOnly As Boolean = False
        Dim sql_command As New SqlClient.SqlCommand
        Dim sql_adapter As New SqlClient.SqlDataAdapter

        ' UBound with no dimension argument reads the first dimension, like GetUpperBound(0) in
        ' the other methods.
        For i = 0 To UBound(sql_parameters)
            If sql_parameters(i, 1) <> "" Then
                this_criteria = UCase(RTrim(sql_parameters(i, 0)))
                If this_criteria = "RSTAT_TYPE_CODE" Then
                    comman_string = comman_string & "site.rstat_type_code='" & Replace(CStr(sql_parameters(i, 1)), "'", "''") & "' and "
                ElseIf this_criteria = "COUNT_ONLY" Then
                    If sql_parameters(i, 1) = 1 Then bCountOnly = True
                ElseIf this_criteria = "INCLUDE_TESTERS" Then
                    ' Only INCLUDE_TESTERS = 0 adds a filter, which keeps sites whose st_type_code
                    ' is '2'. Any other non-empty value leaves sites of every type in.
                    If sql_parameters(i, 1) = 0 Then comman_string = comman_string & "site.st_type_code='2' and "
                Else
                    ' No "site." prefix is added, so a key can name a column of a joined table,
                    ' for example user_count.users, which becomes [user_count].[users].
                    comman_string = comman_string & QuoteColumnName(sql_parameters(i, 0)) & " ='" & Replace(CStr(sql_parameters(i, 1)), "'", "''") & "' and "
                End If
            End If
        Next i

        If bCountOnly Then
            sql_string = "SELECT COUNT(*) "
        Else
            sql_string = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If

        ' Each derived table groups by site_code, so it joins at most one row to each site and
        ' COUNT(*) still counts sites. Left joins keep sites with no agents or groups, and for
        ' those users and groups are NULL.
        sql_string = sql_string & " FROM site left join (select site_code, count(*) as users" &
            " from agent_on_site group by site_code) as user_count on site.site_code=user_count.site_code " &
            "left join (select site_code,count(*) as groups" &
            " from agent_group_on_site group by site_code) as group_count on site.site_code=group_count.site_code "

        If comman_string <> "" Then
            sql_string = sql_string & " where " & ClsUtil.removeLastAndORInString(comman_string)
        End If
        If bCountOnly Then
            Return _clsDBGlobs.GetCountOnly(sql_connection, sql_string, False, 0L)
        Else
            ' The sort is added only for the row query, for the same aggregate reason as in
            ' q_belmemex_enterprise_type_list.
            sql_string = sql_string & " order by site.user_tag_ident asc"
            sql_command.CommandText = sql_string
            sql_command.Connection = sql_connection
            sql_adapter.SelectCommand = sql_command
            sql_adapter.Fill(return_dataset, "q_belmemex_agents_and_groups_on_site")
            ' Reading the table by its unique name makes the return value this query's row count,
            ' whatever else the dataset holds.
            Return return_dataset.Tables("q_belmemex_agents_and_groups_on_site").Rows.Count

        End If

    End Function

    ''' <summary>
    ''' Reads site_event rows or their count. GET_LAST_EVENT narrows the result to the newest row,
    ''' and STRUCTURE_ONLY returns just the columns. Other keys filter site_event columns by
    ''' equality.
    ''' </summary>
    Public Function q_belmemex_site_event_list(sql_connection As SqlClient.SqlConnection, sql_parameters(,) As Object, return_columns(,) As Object, Optional return_dataset As DataSet = Nothing) As Integer
        Dim sql_string As String = "SELECT "
        Dim comman_string As String = ""
        Dim i As Integer
        Dim this_criteria As String
        Dim bCountOnly As Boolean = False
        Dim bStructureOnly As Boolean = False
        Dim sql_command As New SqlClient.SqlCommand
        Dim sql_adapter As New SqlClient.SqlDataAdapter
        ' Stays empty unless GET_LAST_EVENT is set, so other queries get no ORDER BY.
        Dim sort As String = ""

        For i = 0 To UBound(sql_parameters)
            If sql_parameters(i, 1) <> "" Then
                this_criteria = UCase(RTrim(sql_parameters(i, 0)))
                If this_criteria = "COUNT_ONLY" Then
                    If sql_parameters(i, 1) = 1 Then bCountOnly = True
                ElseIf this_criteria = "GET_LAST_EVENT" Then
                    ' Adds TOP 1 right after "SELECT " and before the columns, which are appended
                    ' after the loop. The descending gmt_created sort makes that single row the
                    ' newest event.
                    If sql_parameters(i, 1) = 1 Then
                        sql_string = sql_string & " top 1 "
                        sort = " order by gmt_created desc"
                    End If
                ElseIf this_criteria = "STRUCTURE_ONLY" Then
                    If sql_parameters(i, 1) = 1 Then bStructureOnly = True
                Else
                    comman_string = comman_string & "site_event." & QuoteColumnName(sql_parameters(i, 0)) & "='" & Replace(CStr(sql_parameters(i, 1)), "'", "''") & "' and "
                End If
            End If
        Next i
        ' The select list is appended only after the loop, so " top 1 " always lands before it no
        ' matter where GET_LAST_EVENT sits in the array.
        If bCountOnly Then
            sql_string = sql_string & "COUNT(*) FROM  site_event "
        Else
            sql_string = sql_string & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM  site_event "
        End If
        If bStructureOnly Then
            ' STRUCTURE_ONLY takes priority and drops every column filter, so a count in this mode
            ' is 0 and a fill yields an empty table with the selected columns.
            sql_string &= " where 1=2 "
        Else
            If comman_string <> "" Then
                sql_string = sql_string & " where " & ClsUtil.removeLastAndORInString(comman_string)
            End If
        End If
        If bCountOnly Then
            ' Returning here keeps the descending sort off the count query. A count with
            ' GET_LAST_EVENT still works, because TOP 1 over a single aggregate row changes
            ' nothing.
            Return _clsDBGlobs.GetCountOnly(sql_connection, sql_string, False, 0L)
        End If
        sql_string = sql_string & " " & sort
        sql_command.CommandText = sql_string
        sql_command.Connection = sql_connection
        sql_adapter.SelectCommand = sql_command
        sql_adapter.Fill(return_dataset, "q_belmemex_site_event_list")
        ' Counts by the table's own name, so at most 1 row comes back when GET_LAST_EVENT is set.
        Return return_dataset.Tables("q_belmemex_site_event_list").Rows.Count

    End Function

#End Region

End Class
End Namespace
