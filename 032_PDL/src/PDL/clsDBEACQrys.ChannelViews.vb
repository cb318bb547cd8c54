' Builds and runs read-only SELECT statements over channel, module and mapping tables, one method
' per query, each returning a row count. Each method walks the two-column sql_parameters array of
' name/value pairs. It turns the COUNT_ONLY and STRUCTURE_ONLY keys into flags and other names
' into equality filters, quoted through SqlColumnName and SqlTextLiteral. It then assembles the
' select list from return_columns with _clsDBGlobs.BuildSelectColumns, adds the FROM clause and
' the WHERE text. With COUNT_ONLY the statement goes to _clsDBGlobs.GetCountOnly; otherwise a
' SqlDataAdapter fills a table named after the method in the caller's DataSet, and that table's
' row count is returned.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Collection
Imports System.Data
Imports System.Data.SqlClient
Imports CYREVO.Shared
Imports System.Text.RegularExpressions

Namespace PDL
    Partial Public Class clsDBEACQrys

        ''' <summary>
        ''' Trims the name and wraps it in square brackets, doubling any closing bracket inside so
        ''' the bracket stays part of the identifier; for example " a]b " becomes [a]]b].
        ''' </summary>
        Private Shared Function SqlColumnName(ByVal name As Object) As String
            Return "[" & Trim(CStr(name)).Replace("]", "]]") & "]"
        End Function

        ''' <summary>
        ''' Wraps the value's string form in single quotes and doubles each embedded quote, so
        ''' O'Neil becomes 'O''Neil'. Numbers are quoted too, so every filter compares a column
        ''' against a text literal and conversion to the column type is left to the server.
        ''' </summary>
        Private Shared Function SqlTextLiteral(ByVal value As Object) As String
            Return "'" & CStr(value).Replace("'", "''") & "'"
        End Function

#Region " BelmeMex Views"
        ''' <summary>
        ''' Returns the number of matching channel_num_data rows when COUNT_ONLY is 1. Otherwise it
        ''' fills table q_belmemex_channel_num_data in return_dataset and returns that table's row
        ''' count, so a caller wanting rows must supply a DataSet.
        ''' </summary>
        Function q_belmemex_channel_num_data(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
            Dim sSelect As String
            Dim sWhere As String = ""
            Dim l As Integer
            Dim count_only As Boolean
            Dim structure_only As Boolean
            Dim no_records As Boolean = False
            Dim sql_command As New SqlCommand
            Dim sql_data_adapter As New SqlDataAdapter
            ' sql_parameters is read as rows of (name, value); UBound on dimension 1 gives the
            ' last row index, so a one-row array is visited once.
            For l = 0 To UBound(sql_parameters, 1)
                ' Rows whose value converts to an empty string, such as Nothing, DBNull or "", are
                ' skipped and add no filter.
                If Convert.ToString(sql_parameters(l, 1)) <> "" Then
                    ' Keys are compared after RTrim and UCase, so "count_only " matches
                    ' COUNT_ONLY.
                    Select Case UCase(RTrim(CStr(sql_parameters(l, 0))))
                        Case "COUNT_ONLY"
                            ' Under Option Strict Off this comparison is late-bound, so both 1 and
                            ' "1" set the flag, while 0 leaves it off.
                            If (sql_parameters(l, 1) = 1) Then count_only = True
                            Continue For
                        Case "STRUCTURE_ONLY"
                            ' STRUCTURE_ONLY sets no_records, which later forces an always-false
                            ' WHERE so the result carries columns but no rows.
                            If (sql_parameters(l, 1) = 1) Then no_records = True
                            Continue For
                        Case Else
                            ' Each other key becomes one equality test followed by " and "; the
                            ' pair (serial, A1) appends channel_num_data.[serial] = 'A1' and . The
                            ' trailing connector is later passed through removeLastAndORInString.
                            sWhere = sWhere & "channel_num_data." & SqlColumnName(sql_parameters(l, 0)) & " = " & SqlTextLiteral(sql_parameters(l, 1)) & " and "
                    End Select
                End If
            Next l
            If (count_only) Then
                sSelect = "Select count(*) "
            Else
                ' return_columns goes to BuildSelectColumns with an empty second argument to form
                ' the select list.
                sSelect = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
            End If
            sSelect = sSelect & " from channel_num_data "
            If no_records Then
                ' 1 = 2 is never true, so a count gives zero and a fill gives an empty table with
                ' the result's columns; any filters collected above are dropped.
                sSelect = sSelect & " where 1 = 2"
            Else
                ' The WHERE clause is added only when at least one filter was collected, and its
                ' text first goes through removeLastAndORInString to deal with the trailing
                ' connector.
                If sWhere <> "" Then sSelect = sSelect & " where " & ClsUtil.removeLastAndORInString(sWhere)
            End If
            If (count_only) Then
                ' The count path returns before ORDER BY is appended, since ordering does not
                ' change a count.
                Return _clsDBGlobs.GetCountOnly(sql_connection, sSelect, False, 0L)
            Else
                sSelect = sSelect & " order by channel_num_data.channel_UUID asc  "
                sql_command.CommandText = sSelect
                sql_command.Connection = sql_connection
                sql_data_adapter.SelectCommand = sql_command
                ' Fill opens a closed connection and closes it again afterwards; if the DataSet
                ' already holds a table of this name, rows are added to it and the returned count
                ' covers the whole table.
                sql_data_adapter.Fill(return_dataset, "q_belmemex_channel_num_data")
                Return return_dataset.Tables("q_belmemex_channel_num_data").Rows.Count
            End If
        End Function
        ''' <summary>
        ''' Same flow as q_belmemex_channel_num_data, but rows come from channel_items left-joined
        ''' to ref_BelmeMex_meas_loc and, through it, to eng_unit_type.
        ''' </summary>
        Function q_belmemex_channel_items(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
            Dim sSelect As String
            Dim sWhere As String = ""
            Dim l As Integer
            Dim count_only As Boolean
            Dim structure_only As Boolean
            Dim no_records As Boolean = False
            Dim sql_command As New SqlCommand
            Dim sql_data_adapter As New SqlDataAdapter
            For l = 0 To UBound(sql_parameters, 1)
                If Convert.ToString(sql_parameters(l, 1)) <> "" Then
                    Select Case UCase(RTrim(CStr(sql_parameters(l, 0))))
                        Case "COUNT_ONLY"
                            If (sql_parameters(l, 1) = 1) Then count_only = True
                            Continue For
                        Case "STRUCTURE_ONLY"
                            If (sql_parameters(l, 1) = 1) Then no_records = True
                            Continue For
                        Case Else
                            ' Filters are always qualified with channel_items, so the same WHERE
                            ' text fits both the bare count statement and the joined one.
                            sWhere = sWhere & "channel_items." & SqlColumnName(sql_parameters(l, 0)) & " = " & SqlTextLiteral(sql_parameters(l, 1)) & " and "
                    End Select
                End If
            Next l
            If (count_only) Then
                ' The count statement reads channel_items alone, without the joins or DISTINCT, so
                ' it counts matching channel_items rows rather than the distinct joined rows a
                ' fill would return.
                sSelect = "Select count(*) from channel_items "
            Else
                ' ref_BelmeMex_meas_loc is matched on four keys (section id, site, id, type code)
                ' and eng_unit_type on three keys taken from it. Left joins keep channel_items
                ' rows that have no match, with null joined columns, and DISTINCT collapses
                ' identical result rows the joins produce.
                sSelect = "Select distinct " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " from channel_items left join ref_BelmeMex_meas_loc on channel_items.belmemex_as_sect_id=ref_BelmeMex_meas_loc.belmemex_as_sect_id and channel_items.ml_db_site= ref_BelmeMex_meas_loc.ml_db_site and  channel_items.ml_db_id=ref_BelmeMex_meas_loc.ml_db_id and  channel_items.ml_type_code= ref_BelmeMex_meas_loc.ml_type_code left join eng_unit_type on ref_BelmeMex_meas_loc.eu_db_site= eng_unit_type.eu_db_site and ref_BelmeMex_meas_loc.eu_db_id=eng_unit_type.eu_db_id and ref_BelmeMex_meas_loc.eu_type_code=eng_unit_type.eu_type_code "
            End If
            If no_records Then
                sSelect = sSelect & " where 1 = 2"
            Else
                If sWhere <> "" Then sSelect = sSelect & " where " & ClsUtil.removeLastAndORInString(sWhere)
            End If
            If (count_only) Then
                Return _clsDBGlobs.GetCountOnly(sql_connection, sSelect, False, 0L)
            Else
                sSelect = sSelect & " order by channel_items.channel_UUID asc  "
                sql_command.CommandText = sSelect
                sql_command.Connection = sql_connection
                sql_data_adapter.SelectCommand = sql_command
                sql_data_adapter.Fill(return_dataset, "q_belmemex_channel_items")
                Return return_dataset.Tables("q_belmemex_channel_items").Rows.Count
            End If
        End Function
        ''' <summary>
        ''' Lists modules attached to eam rows through scm_on_eam, expanded by the per-type
        ''' configuration defaults, the per-slot asset defaults and the matching channel mapping,
        ''' and adds a computed physical_channel column.
        ''' </summary>
        Function q_belmemex_channel_items_by_belmemex_global(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
            Dim sSelect As String
            Dim sWhere As String = ""
            Dim l As Integer
            Dim count_only As Boolean
            Dim structure_only As Boolean
            Dim no_records As Boolean = False
            Dim sql_command As New SqlCommand
            Dim sql_data_adapter As New SqlDataAdapter
            For l = 0 To UBound(sql_parameters, 1)
                If Convert.ToString(sql_parameters(l, 1)) <> "" Then
                    Select Case UCase(RTrim(CStr(sql_parameters(l, 0))))
                        Case "COUNT_ONLY"
                            If (sql_parameters(l, 1) = 1) Then count_only = True
                            Continue For
                        Case "STRUCTURE_ONLY"
                            If (sql_parameters(l, 1) = 1) Then no_records = True
                            Continue For
                        ' These two keys filter the asset defaults table, and EAM_UUID filters the
                        ' joined eam row. Any other name filters ref_belmemex_scm_config_defaults.
                        Case "BELMEMEX_AS_TYPE_ID", "HAS_DRIVE"
                            sWhere = sWhere & "ref_belmemex_scm_asset_config_defaults." & SqlColumnName(sql_parameters(l, 0)) & " = " & SqlTextLiteral(sql_parameters(l, 1)) & " and "
                        Case "EAM_UUID"
                            ' EAM_UUID is not used as a column name here; its value is matched
                            ' against eam.uuid directly.
                            sWhere = sWhere & "eam.uuid= " & SqlTextLiteral(sql_parameters(l, 1)) & " and "
                        Case Else
                            sWhere = sWhere & "ref_belmemex_scm_config_defaults." & SqlColumnName(sql_parameters(l, 0)) & " = " & SqlTextLiteral(sql_parameters(l, 1)) & " and "
                    End Select
                End If
            Next l
            If (count_only) Then
                sSelect = "Select count(*) "
            Else
                ' physical_channel advances by three per slot: slot 2 with physical_channel_index
                ' 1 gives 3*(2-1)+1 = 4, and slot 1 with index 0 gives 0.
                sSelect = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & ", (3 *(scm.slot-1) + ref_belmemex_scm_config_defaults.physical_channel_index) as physical_channel "
            End If
            ' Asset defaults join on slot only, so each module row pairs with every asset default
            ' for its slot. The channel mapping must match both multi_mode and belmemex_as_type_id,
            ' and filters on these tables drop the rows left unmatched by the left joins.
            sSelect = sSelect & " from scm_on_eam left join scm on scm.scm_serial_number=scm_on_eam.scm_serial_number left join eam on scm_on_eam.eam_UUID=eam.UUID left join ref_scm_physical_type on ref_scm_physical_type.scm_physical_type=scm.scm_physical_type left join ref_belmemex_scm_config_defaults on scm.scm_physical_type=ref_belmemex_scm_config_defaults.scm_physical_type left join ref_belmemex_scm_asset_config_defaults on ref_belmemex_scm_asset_config_defaults.slot=scm.slot left join ref_belmemex_channel_mapping on ref_belmemex_channel_mapping.multi_mode=ref_belmemex_scm_config_defaults.multi_mode    and ref_belmemex_scm_asset_config_defaults.belmemex_as_type_id = ref_belmemex_channel_mapping.belmemex_as_type_id left join ref_belmemex_channel_application_type on ref_belmemex_channel_application_type.application_type=ref_belmemex_scm_config_defaults.application_type left join ref_BelmeMex_as_sect_type on ref_BelmeMex_as_sect_type.belmemex_as_sect_id=ref_belmemex_scm_asset_config_defaults.belmemex_as_sect_id "
            If no_records Then
                sSelect = sSelect & " where 1 = 2"
            Else
                If sWhere <> "" Then sSelect = sSelect & " where " & ClsUtil.removeLastAndORInString(sWhere)
            End If
            If (count_only) Then
                Return _clsDBGlobs.GetCountOnly(sql_connection, sSelect, False, 0L)
            Else
                ' Rows are grouped by eam and slot, then ordered by serial number, asset
                ' assignment, channel index and multi_mode, so the rows of one module stay
                ' together.
                sSelect = sSelect & "order by eam.uuid, scm.slot, scm.scm_serial_number, ref_belmemex_scm_config_defaults.asset_assignment, ref_belmemex_scm_config_defaults.physical_channel_index, ref_belmemex_scm_config_defaults.multi_mode"
                sql_command.CommandText = sSelect
                sql_command.Connection = sql_connection
                sql_data_adapter.SelectCommand = sql_command
                sql_data_adapter.Fill(return_dataset, "q_belmemex_channel_items_by_belmemex_global")
                Return return_dataset.Tables("q_belmemex_channel_items_by_belmemex_global").Rows.Count
            End If
        End Function
        ''' <summary>
        ''' Reads ref_belmemex_channel_global_num_data with its mapping row left-joined on
        ''' belmemex_channel_mapping; no ORDER BY is added, so row order is whatever the server
        ''' returns.
        ''' </summary>
        Function q_belmemex_channel_num_data_by_belmemex_global(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
            Dim sSelect As String
            Dim sWhere As String = ""
            Dim l As Integer
            Dim count_only As Boolean
            Dim structure_only As Boolean
            Dim no_records As Boolean = False
            Dim sql_command As New SqlCommand
            Dim sql_data_adapter As New SqlDataAdapter
            For l = 0 To UBound(sql_parameters, 1)
                If Convert.ToString(sql_parameters(l, 1)) <> "" Then
                    Select Case UCase(RTrim(CStr(sql_parameters(l, 0))))
                        Case "COUNT_ONLY"
                            If (sql_parameters(l, 1) = 1) Then count_only = True
                            Continue For
                        Case "STRUCTURE_ONLY"
                            If (sql_parameters(l, 1) = 1) Then no_records = True
                            Continue For
                        ' These two keys filter the mapping table. Any other name filters
                        ' ref_belmemex_channel_global_num_data.
                        Case "BELMEMEX_AS_TYPE_ID", "MULTI_MODE"
                            sWhere = sWhere & "ref_belmemex_channel_mapping." & SqlColumnName(sql_parameters(l, 0)) & " = " & SqlTextLiteral(sql_parameters(l, 1)) & " and "
                        ' EAM_UUID and HAS_DRIVE fall into an empty case, so passing them adds no
                        ' filter instead of testing columns of the global data table.
                        Case "EAM_UUID", "HAS_DRIVE"
                        Case Else
                            sWhere = sWhere & "ref_belmemex_channel_global_num_data." & SqlColumnName(sql_parameters(l, 0)) & " = " & SqlTextLiteral(sql_parameters(l, 1)) & " and "
                    End Select
                End If
            Next l
            If (count_only) Then
                sSelect = "Select count(*) "
            Else
                sSelect = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
            End If
            ' Filters on ref_belmemex_channel_mapping test the left-joined side, so whenever
            ' BELMEMEX_AS_TYPE_ID or MULTI_MODE is given, rows without a mapping are dropped
            ' because a null never equals the literal.
            sSelect = sSelect & " from ref_belmemex_channel_global_num_data left join ref_belmemex_channel_mapping on ref_belmemex_channel_mapping.belmemex_channel_mapping=ref_belmemex_channel_global_num_data.belmemex_channel_mapping "
            If no_records Then
                sSelect = sSelect & " where 1 = 2"
            Else
                If sWhere <> "" Then sSelect = sSelect & " where " & ClsUtil.removeLastAndORInString(sWhere)
            End If
            If (count_only) Then
                Return _clsDBGlobs.GetCountOnly(sql_connection, sSelect, False, 0L)
            Else
                sql_command.CommandText = sSelect
                sql_command.Connection = sql_connection
                sql_data_adapter.SelectCommand = sql_command
                sql_data_adapter.Fill(return_dataset, "q_belmemex_channel_num_data_by_belmemex_global")
                Return return_dataset.Tables("q_belmemex_channel_num_data_by_belmemex_global").Rows.Count
            End If
        End Function
        ''' <summary>
        ''' Reads the asset config defaults with their section type and application type rows. Only
        ''' BELMEMEX_AS_TYPE_ID and HAS_DRIVE filter; with no Case Else, any other key is ignored.
        ''' </summary>
        Function q_belmemex_scm_asset_config_defaults(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
            Dim sSelect As String
            Dim sWhere As String = ""
            Dim l As Integer
            Dim count_only As Boolean
            Dim structure_only As Boolean
            Dim no_records As Boolean = False
            Dim sql_command As New SqlCommand
            Dim sql_data_adapter As New SqlDataAdapter
            For l = 0 To UBound(sql_parameters, 1)
                If Convert.ToString(sql_parameters(l, 1)) <> "" Then
                    Select Case UCase(RTrim(CStr(sql_parameters(l, 0))))
                        Case "COUNT_ONLY"
                            If (sql_parameters(l, 1) = 1) Then count_only = True
                            Continue For
                        Case "STRUCTURE_ONLY"
                            If (sql_parameters(l, 1) = 1) Then no_records = True
                            Continue For
                        Case "BELMEMEX_AS_TYPE_ID", "HAS_DRIVE"
                            sWhere = sWhere & "ref_belmemex_scm_asset_config_defaults." & SqlColumnName(sql_parameters(l, 0)) & " = " & SqlTextLiteral(sql_parameters(l, 1)) & " and "
                    End Select
                End If
            Next l
            If (count_only) Then
                sSelect = "Select count(*) "
            Else
                sSelect = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
            End If
            sSelect = sSelect & " from ref_belmemex_scm_asset_config_defaults left join ref_BelmeMex_as_sect_type on ref_BelmeMex_as_sect_type.belmemex_as_sect_id=ref_belmemex_scm_asset_config_defaults.belmemex_as_sect_id left join ref_belmemex_channel_application_type on ref_belmemex_channel_application_type.application_type=ref_belmemex_scm_asset_config_defaults.application_type"
            If no_records Then
                sSelect = sSelect & " where 1 = 2"
            Else
                If sWhere <> "" Then sSelect = sSelect & " where " & ClsUtil.removeLastAndORInString(sWhere)
            End If
            If (count_only) Then
                Return _clsDBGlobs.GetCountOnly(sql_connection, sSelect, False, 0L)
            Else
                sql_command.CommandText = sSelect
                sql_command.Connection = sql_connection
                sql_data_adapter.SelectCommand = sql_command
                sql_data_adapter.Fill(return_dataset, "q_belmemex_scm_asset_config_defaults")
                Return return_dataset.Tables("q_belmemex_scm_asset_config_defaults").Rows.Count
            End If
        End Function
        ''' <summary>
        ''' Returns scm_on_channel rows joined to their scm module and its physical type, with the
        ''' same flags and return value as the methods above.
        ''' </summary>
        Function q_belmemex_scm_on_channel(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
            Dim sSelect As String
            Dim sWhere As String = ""
            Dim l As Integer
            Dim count_only As Boolean
            Dim structure_only As Boolean
            Dim no_records As Boolean = False
            Dim sql_command As New SqlCommand
            Dim sql_data_adapter As New SqlDataAdapter
            For l = 0 To UBound(sql_parameters, 1)
                If Convert.ToString(sql_parameters(l, 1)) <> "" Then
                    Select Case UCase(RTrim(CStr(sql_parameters(l, 0))))
                        Case "COUNT_ONLY"
                            If (sql_parameters(l, 1) = 1) Then count_only = True
                            Continue For
                        Case "STRUCTURE_ONLY"
                            If (sql_parameters(l, 1) = 1) Then no_records = True
                            Continue For
                        Case Else
                            sWhere = sWhere & "scm_on_channel." & SqlColumnName(sql_parameters(l, 0)) & " = " & SqlTextLiteral(sql_parameters(l, 1)) & " and "
                    End Select
                End If
            Next l
            If (no_records) Then
                ' Here STRUCTURE_ONLY replaces the whole statement, so the empty table carries the
                ' scm_on_channel columns only, not the return_columns list or the joined columns.
                sSelect = "select *  from scm_on_channel where 1=2"
            Else
                If (count_only) Then
                    sSelect = "Select count(*) "
                Else
                    sSelect = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
                End If
                sSelect = sSelect & " from scm_on_channel left join scm on scm.scm_serial_number=scm_on_channel.scm_serial_number left join ref_scm_physical_type on scm.scm_physical_type=ref_scm_physical_type.scm_physical_type "
                If sWhere <> "" Then sSelect = sSelect & " where " & ClsUtil.removeLastAndORInString(sWhere)
            End If
            If (count_only) Then
                Return _clsDBGlobs.GetCountOnly(sql_connection, sSelect, False, 0L)
            Else
                sql_command.CommandText = sSelect
                sql_command.Connection = sql_connection
                sql_data_adapter.SelectCommand = sql_command
                sql_data_adapter.Fill(return_dataset, "q_belmemex_scm_on_channel")
                Return return_dataset.Tables("q_belmemex_scm_on_channel").Rows.Count
            End If
        End Function
        ''' <summary>
        ''' Works as q_belmemex_scm_on_channel does, but over channel_on_segment alone with no joins
        ''' and no ORDER BY.
        ''' </summary>
        Function q_belmemex_channel_on_segment(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
            Dim sSelect As String
            Dim sWhere As String = ""
            Dim l As Integer
            Dim count_only As Boolean
            Dim structure_only As Boolean
            Dim no_records As Boolean = False
            Dim sql_command As New SqlCommand
            Dim sql_data_adapter As New SqlDataAdapter
            For l = 0 To UBound(sql_parameters, 1)
                If Convert.ToString(sql_parameters(l, 1)) <> "" Then
                    Select Case UCase(RTrim(CStr(sql_parameters(l, 0))))
                        Case "COUNT_ONLY"
                            If (sql_parameters(l, 1) = 1) Then count_only = True
                            Continue For
                        Case "STRUCTURE_ONLY"
                            If (sql_parameters(l, 1) = 1) Then no_records = True
                            Continue For
                        Case Else
                            sWhere = sWhere & "channel_on_segment." & SqlColumnName(sql_parameters(l, 0)) & " = " & SqlTextLiteral(sql_parameters(l, 1)) & " and "
                    End Select
                End If
            Next l
            If (no_records) Then
                ' As above, STRUCTURE_ONLY yields every channel_on_segment column rather than the
                ' requested return_columns.
                sSelect = "select *  from channel_on_segment where 1=2"
            Else
                If (count_only) Then
                    sSelect = "Select count(*) "
                Else
                    sSelect = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
                End If
                sSelect = sSelect & " from channel_on_segment "
                If sWhere <> "" Then sSelect = sSelect & " where " & ClsUtil.removeLastAndORInString(sWhere)
            End If
            If (count_only) Then
                Return _clsDBGlobs.GetCountOnly(sql_connection, sSelect, False, 0L)
            Else
                sql_command.CommandText = sSelect
                sql_command.Connection = sql_connection
                sql_data_adapter.SelectCommand = sql_command
                sql_data_adapter.Fill(return_dataset, "q_belmemex_channel_on_segment")
                Return return_dataset.Tables("q_belmemex_channel_on_segment").Rows.Count
            End If
        End Function
        ''' <summary>
        ''' Returns scm_on_eam rows together with how many scm_on_eam rows share each row's serial
        ''' number.
        ''' </summary>
        Function q_belmemex_scm_on_eam(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
            Dim sSelect As String
            Dim sWhere As String = ""
            Dim l As Integer
            Dim count_only As Boolean
            Dim structure_only As Boolean
            Dim no_records As Boolean = False
            Dim sql_command As New SqlCommand
            Dim sql_data_adapter As New SqlDataAdapter
            For l = 0 To UBound(sql_parameters, 1)
                If Convert.ToString(sql_parameters(l, 1)) <> "" Then
                    Select Case UCase(RTrim(CStr(sql_parameters(l, 0))))
                        Case "COUNT_ONLY"
                            If (sql_parameters(l, 1) = 1) Then count_only = True
                            Continue For
                        Case "STRUCTURE_ONLY"
                            If (sql_parameters(l, 1) = 1) Then no_records = True
                            Continue For
                        Case Else
                            ' Filters are qualified with scm_on_eam so a scm_serial_number filter
                            ' is not ambiguous with the same column in tbl_occur.
                            sWhere = sWhere & "scm_on_eam." & SqlColumnName(sql_parameters(l, 0)) & " = " & SqlTextLiteral(sql_parameters(l, 1)) & " and "
                    End Select
                End If
            Next l
            If (no_records) Then
                sSelect = "select *  from scm_on_eam where 1=2"
            Else
                If (count_only) Then
                    sSelect = "Select count(*) "
                Else
                    sSelect = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
                End If
                ' tbl_occur counts scm_on_eam rows per scm_serial_number over the whole table,
                ' before the WHERE applies. A serial listed on two eam rows therefore shows
                ' occurrence 2 even when a filter returns only one of them. Rows with a null
                ' serial number find no join match and get a null occurrence.
                sSelect = sSelect & " from scm_on_eam left join (select  scm_serial_number, count(*) as occurrence from scm_on_eam group by scm_serial_number) as tbl_occur on scm_on_eam.scm_serial_number = tbl_occur.scm_serial_number "
                If sWhere <> "" Then sSelect = sSelect & " where " & ClsUtil.removeLastAndORInString(sWhere)
            End If
            If (count_only) Then
                Return _clsDBGlobs.GetCountOnly(sql_connection, sSelect, False, 0L)
            Else
                ' No ORDER BY is added here, so the filled rows arrive in server order.
                sql_command.CommandText = sSelect
                sql_command.Connection = sql_connection
                sql_data_adapter.SelectCommand = sql_command
                sql_data_adapter.Fill(return_dataset, "q_belmemex_scm_on_eam")
                Return return_dataset.Tables("q_belmemex_scm_on_eam").Rows.Count
            End If
        End Function
#End Region

    End Class
End Namespace
