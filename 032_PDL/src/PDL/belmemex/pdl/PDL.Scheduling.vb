' Reads and writes the analysis-service and site scheduling records through the class's generic
' getList, getTableDataList and updateDB calls. Each reader that calls getList fills two arrays
' matched by index, one of field names and one of values. The first pair is always sConnectToken
' with the SQL connection string, and the arrays go to getList with a query name. Several
' templates share a query with the matching list reader and send only structure_only and
' count_only. Some readers rename the returned q_belmemex_* table and turn a byte column into text
' with asciiDecodeDataColumn; editSiteSchedule reverses that with asciiEncodeDataColumn before
' saving, so the table and column names on read and write must agree.
Option Strict Off
Option Explicit On

Imports System
Imports System.Collections.Generic
Imports System.Text
Imports System.Linq
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports System.Data
Imports System.Data.SqlClient

Imports belmemex.util
Imports belmemex.util.Crypt


Namespace PDL.belmemex.pdl
Partial Public Class PDL
    Implements ICloneable

    'ANALYSIS SERVICE

#Region "Scheduling"

#Region "AS Schedule Retreival"
    '---------------------------------------------------------------------
	' get schedule_config_item_list()
	' Gets all as schedule items that meet the criteria - selector=string,
	' variable=value,variable2=value2
	'---------------------------------------------------------------------
	Public Function getAsScheduleConfigItemList(Optional ByVal as_sched_config_item_id As String = "", Optional ByVal min_gmt_created As String = "", Optional ByVal max_gmt_created As String = "", Optional ByVal belmemex_as_class_id As String = "", Optional ByVal belmemex_as_type_id As String = "", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "", Optional ByRef data_definition_dataset As DataSet = Nothing, Optional structure_only As Boolean = False) As DataSet
        Try
            ' The two arrays are paired by index, so a new field needs a value at the same index
            ' and both bounds raised; with bound 7 each array holds eight entries.
            Dim schedulerFields(7) As String
            Dim schedulerValues(7) As String
            schedulerFields(0) = "sConnectToken"
			schedulerFields(1) = "as_sched_config_item_id"
			schedulerFields(2) = "GMT_CREATED_MIN"
			schedulerFields(3) = "GMT_CREATED_MAX"
			schedulerFields(4) = "belmemex_as_class_id"
			schedulerFields(5) = "belmemex_as_type_id"
			schedulerFields(6) = "count_only"
			schedulerFields(7) = "structure_only"

			'''' Set Selection Values
			schedulerValues(0) = _connectToken.GetSqlAuthenticationConnectionString
			' Unset filters are sent as empty strings rather than left out, so the arrays always
			' have the same length and order.
			schedulerValues(1) = as_sched_config_item_id
			schedulerValues(2) = min_gmt_created
			schedulerValues(3) = max_gmt_created
			schedulerValues(4) = belmemex_as_class_id
			schedulerValues(5) = belmemex_as_type_id
			' convertCountOnly turns the Boolean into the string sent to getList, and the same
			' helper serves structure_only.
			schedulerValues(6) = convertCountOnly(count_only)
			schedulerValues(7) = convertCountOnly(structure_only)

            ' This method does not rename the table, so the decode below targets the query's own
            ' table name, q_belmemex_as_sched_config_item_list.
            Dim ds As DataSet = Me.getList("getAsScheduleConfigItemList", schedulerFields, schedulerValues, row_count, data_definition_dataset, "")

            ' Decoding writes to every row, which marks the rows Modified; AcceptChanges sets them
            ' back to Unchanged so a later GetChanges(Modified) sees only the caller's own edits.
            ' If no table has this name, the decode falls back to the first table.
            If General.isValidDataset(ds) Then
                Me.asciiDecodeDataColumn(ds, "schedule_detail", "q_belmemex_as_sched_config_item_list")
                ds.AcceptChanges()
            End If

            ' ds is returned whether or not the check passed; when it fails, nothing is decoded.
            Return ds
        Catch ex As Exception
			' Throw ex passes the exception on to the caller but restarts its stack trace at this
			' method.
			Throw ex
		End Try
	End Function
    ' returns the template as_sched_item structure with no data in the data columns
    ' with schema information
    Public Function getAsScheduleConfigItemTemplate(Optional ByVal structure_only As Boolean = True, _
                                        Optional ByVal count_only As Boolean = False, _
                        Optional ByRef row_count As String = "", _
                        Optional ByRef data_definition_dataset As DataSet = Nothing) As DataSet
        ' Uses the same query as getAsScheduleConfigItemList but sends only the two flags, so no
        ' id or date filter reaches it.
        Try
            Dim schedulerFields(2) As String
            Dim schedulerValues(2) As String
            schedulerFields(0) = "sConnectToken"
            schedulerFields(1) = "structure_only"
            schedulerFields(2) = "count_only"

            '''' Set Selection Values
            schedulerValues(0) = _connectToken.GetSqlAuthenticationConnectionString
            schedulerValues(1) = convertCountOnly(structure_only)
            schedulerValues(2) = convertCountOnly(count_only)

            Dim ds As DataSet = Me.getList("getAsScheduleConfigItemList", schedulerFields, schedulerValues, row_count, data_definition_dataset, "")
            ' The rename runs before the validity check, so a Nothing result or one without
            ' q_belmemex_as_sched_config_item_list throws here and is rethrown; the decode below
            ' must use the new name.
            ds.Tables("q_belmemex_as_sched_config_item_list").TableName = "as_schedule_config_items"

            If General.isValidDataset(ds) Then
                Me.asciiDecodeDataColumn(ds, "schedule_detail", "as_schedule_config_items")
                ds.AcceptChanges()
            End If

            Return ds
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region


#Region "SITE Table Schedule Retreival"
    ''' <summary>
    ''' Fixes structure_only to True and count_only to False, and keeps row_count local, so the
    ''' caller gets the site_schedule table and never sees a count.
    ''' </summary>
    Public Function getSiteScheduleTemplate(Optional ByRef data_definition_dataset As DataSet = Nothing) As DataSet
        Try
            Dim schedulerFields(2) As String
            Dim schedulerValues(2) As String
            schedulerFields(0) = "sConnectToken"
            schedulerFields(1) = "structure_only"
            schedulerFields(2) = "count_only"

            '''' Set Selection Values
            schedulerValues(0) = _connectToken.GetSqlAuthenticationConnectionString
            schedulerValues(1) = convertCountOnly(True)
            schedulerValues(2) = convertCountOnly(False)
            Dim row_count As String = ""
            Dim ds As DataSet = Me.getList("getSiteScheduleTemplate", schedulerFields, schedulerValues, row_count, data_definition_dataset, "")
            ' Same precondition as above: the result must contain q_belmemex_site_schedule, or the
            ' rename throws.
            ds.Tables("q_belmemex_site_schedule").TableName = "site_schedule"

            If General.isValidDataset(ds) Then
                ' Turns the stored bytes of data_value into text; editSiteSchedule turns them back
                ' into bytes before saving.
                Me.asciiDecodeDataColumn(ds, "data_value", "site_schedule")
                ds.AcceptChanges()
            End If

            Return ds
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Returns site_schedule rows for site_code with data_value as text, the form that
    ''' editSiteSchedule expects when changes are saved.
    ''' </summary>
    Public Function getSiteScheduleList(Optional ByVal site_code As String = "", _
                                        Optional ByVal count_only As Boolean = False, _
                        Optional ByRef row_count As String = "", _
                        Optional ByRef data_definition_dataset As DataSet = Nothing) As DataSet

        Try
            Dim schedulerFields(2) As String
            Dim schedulerValues(2) As String
            schedulerFields(0) = "sConnectToken"
            schedulerFields(1) = "site_code"
            schedulerFields(2) = "count_only"

            '''' Set Selection Values
            schedulerValues(0) = _connectToken.GetSqlAuthenticationConnectionString
            schedulerValues(1) = site_code
            schedulerValues(2) = convertCountOnly(count_only)

            Dim ds As DataSet = Me.getList("getSiteScheduleList", schedulerFields, schedulerValues, row_count, data_definition_dataset, "")
            ' Renaming before the decode lets asciiDecodeDataColumn and a later editSiteSchedule,
            ' both keyed on site_schedule, find this table; a result without
            ' q_belmemex_site_schedule throws here.
            ds.Tables("q_belmemex_site_schedule").TableName = "site_schedule"

            If General.isValidDataset(ds) Then
                Me.asciiDecodeDataColumn(ds, "data_value", "site_schedule")
                ds.AcceptChanges()
            End If

            Return ds
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    'END SITE TABLE
#End Region

    '------------------------------------------------------------------
    'getActiveAsOnAsScheduleList
    '   This function returns a list of current (active) single 
    '       scan dischedule assignments depending on the selection
    '       criteria.
    '------------------------------------------------------------------
    Public Function getActiveAsOnAsScheduleList(Optional ByVal sched_config_id As String = "", Optional ByVal asset_org_site As String = "", Optional ByVal asset_UUID As String = "", Optional ByVal gmt_assigned_min As String = "", Optional ByVal gmt_assigned_max As String = "", Optional ByVal gmt_active As String = "", Optional ByVal gmt_inactive As String = "", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        ' The asset_org_site parameter is accepted but its slot always carries an empty string, so
        ' assets are matched by asset_UUID only. No data definition dataset is requested.
        Try
            Dim schedulerFields(8) As String
            Dim schedulerValues(8) As String
            schedulerFields(0) = "sConnectToken"
            schedulerFields(1) = "sched_config_id"
            schedulerFields(2) = "asset_org_site"
            schedulerFields(3) = "asset_UUID"
            schedulerFields(4) = "gmt_assigned_min"
            schedulerFields(5) = "gmt_assigned_max"
            schedulerFields(6) = "gmt_active"
            schedulerFields(7) = "gmt_inactive"
            schedulerFields(8) = "count_only"

            schedulerValues(0) = _connectToken.GetSqlAuthenticationConnectionString
            schedulerValues(1) = sched_config_id
            schedulerValues(2) = "" 'asset_org_site - use asset_UUID as the primary key for assets
            schedulerValues(3) = asset_UUID
            schedulerValues(4) = gmt_assigned_min
            schedulerValues(5) = gmt_assigned_max
            schedulerValues(6) = gmt_active
            schedulerValues(7) = gmt_inactive
            schedulerValues(8) = convertCountOnly(count_only)

            Dim ds As DataSet = Me.getList("getActiveAsOnAsScheduleList", schedulerFields, schedulerValues, row_count, Nothing, "")

            If General.isValidDataset(ds) Then
                ' The result is not renamed, so unless getList returns a table named
                ' as_schedule_config_items the decode works on the first table.
                Me.asciiDecodeDataColumn(ds, "data_value", "as_schedule_config_items")
                ds.AcceptChanges()
            End If

            Return ds
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Returns getList's DataSet as it comes, with no rename or decode. As in
    ''' getActiveAsOnAsScheduleList, asset_org_site is ignored and an empty string goes in its
    ''' place.
    ''' </summary>
    Public Function getAsOnAsScheduleConfigList(Optional ByVal by_agent_site As String = "", _
                                                Optional ByVal by_agent_uuid As String = "", _
                                                Optional ByVal asset_org_site As String = "", _
                                                Optional ByVal asset_UUID As String = "", _
                                                Optional ByVal as_sched_config_id As String = "", _
                                                Optional ByVal min_gmt_assigned As String = "", _
                                                Optional ByVal max_gmt_assigned As String = "", _
                                                Optional ByVal count_only As Boolean = False, _
                                                Optional ByRef row_count As String = "", _
                                                Optional ByRef data_definition_dataset As DataSet = Nothing, Optional structure_only As Boolean = False) As DataSet
        Try
            Dim schedulerFields(9) As String
            Dim schedulerValues(9) As String
            schedulerFields(0) = "sConnectToken"
            schedulerFields(1) = "by_agent_site"
            schedulerFields(2) = "by_agent_uuid"
            schedulerFields(3) = "asset_org_site"
            schedulerFields(4) = "asset_UUID"
            schedulerFields(5) = "as_sched_config_id"
            schedulerFields(6) = "GMT_ASSIGNED_MIN"
            schedulerFields(7) = "GMT_ASSIGNED_MAX"
            schedulerFields(8) = "count_only"
            schedulerFields(9) = "structure_only"


            '''' Set Selection Values
            schedulerValues(0) = _connectToken.GetSqlAuthenticationConnectionString
            schedulerValues(1) = by_agent_site
            schedulerValues(2) = by_agent_uuid
            schedulerValues(3) = ""   ' we no longer use the site record ... rather the uuid ... may want to change this
            schedulerValues(4) = asset_UUID
            schedulerValues(5) = as_sched_config_id
            schedulerValues(6) = min_gmt_assigned
            schedulerValues(7) = max_gmt_assigned
            schedulerValues(8) = convertCountOnly(count_only)
            schedulerValues(9) = convertCountOnly(structure_only)

            Return Me.getList("getAsOnAsScheduleConfigList", schedulerFields, schedulerValues, row_count, data_definition_dataset, "")

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Shares the getAsOnAsScheduleConfigList query but sends only the two flags. It renames the
    ''' table and, unlike the config item template, decodes nothing.
    ''' </summary>
    Public Function getAsOnAsScheduleConfigTemplate(Optional ByVal structure_only As Boolean = True, _
                                                    Optional ByVal count_only As Boolean = False, _
                                    Optional ByRef row_count As String = "", _
                                    Optional ByRef data_definition_dataset As DataSet = Nothing) As DataSet
        Try
            Dim schedulerFields(2) As String
            Dim schedulerValues(2) As String
            schedulerFields(0) = "sConnectToken"
            schedulerFields(1) = "structure_only"
            schedulerFields(2) = "count_only"


            '''' Set Selection Values
            schedulerValues(0) = _connectToken.GetSqlAuthenticationConnectionString
            schedulerValues(1) = convertCountOnly(structure_only)
            schedulerValues(2) = convertCountOnly(count_only)

            Dim ds As DataSet = Me.getList("getAsOnAsScheduleConfigList", schedulerFields, schedulerValues, row_count, data_definition_dataset, "")
            ' The result must contain q_belmemex_as_on_as_sched_config, or the rename throws.
            ds.Tables("q_belmemex_as_on_as_sched_config").TableName = "as_on_as_schedule_config"

            Return ds

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns audit rows filtered by the given values, unrenamed and undecoded; asset_org_site is
    ''' again replaced by an empty string.
    ''' </summary>
    Public Function getAssetScheduleAuditList(Optional ByVal as_schedule_id As String = "", Optional ByVal asset_org_site As String = "", _
                               Optional ByVal asset_UUID As String = "", _
                               Optional ByVal by_agent_site As String = "", _
                               Optional ByVal by_agent_uuid As String = "", _
                               Optional ByVal min_gmt_audit As String = "", _
                               Optional ByVal max_gmt_audit As String = "", _
                               Optional ByVal as_sched_audit_db_site As String = "", _
                               Optional ByVal as_sched_audit_db_id As String = "", _
                               Optional ByVal as_sched_audit_type_code As String = "", _
                               Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet

        ' The arrays are filled outside the Try, so only the getList call falls under the catch
        ' and rethrow.
        Dim schedulerFields(11) As String
        Dim schedulerValues(11) As String

        schedulerFields(0) = "sConnectToken"
        schedulerFields(1) = "as_schedule_id"
        schedulerFields(2) = "asset_org_site"
        schedulerFields(3) = "asset_UUID"
        schedulerFields(4) = "by_agent_site"
        schedulerFields(5) = "by_agent_uuid"
        schedulerFields(6) = "GMT_AUDIT_MIN"
        schedulerFields(7) = "GMT_AUDIT_MAX"
        schedulerFields(8) = "as_sched_audit_db_site"
        schedulerFields(9) = "as_sched_audit_db_id"
        schedulerFields(10) = "as_sched_audit_type_code"
        schedulerFields(11) = "count_only"


        schedulerValues(0) = _connectToken.GetSqlAuthenticationConnectionString
        schedulerValues(1) = as_schedule_id
        schedulerValues(2) = "" 'asset_org_site
        schedulerValues(3) = asset_UUID
        schedulerValues(4) = by_agent_site
        schedulerValues(5) = by_agent_uuid
        schedulerValues(6) = min_gmt_audit
        schedulerValues(7) = max_gmt_audit
        schedulerValues(8) = as_sched_audit_db_site
        schedulerValues(9) = as_sched_audit_db_id
        schedulerValues(10) = as_sched_audit_type_code
        schedulerValues(11) = convertCountOnly(count_only)


        Try

            Return Me.getList("getAssetScheduleAuditList", schedulerFields, schedulerValues, row_count, Nothing, "")

        Catch ex As Exception
            Throw ex
        End Try

    End Function
    ' returns the template as_schedule_audit structure with no data in the data columns
    ' with schema information
    Public Function getAssetScheduleAuditTemplate(Optional ByVal structure_only As Boolean = True, _
                                                Optional ByVal count_only As Boolean = False, _
                                Optional ByRef row_count As String = "") As DataSet

        ' Reuses the getAssetScheduleAuditList query with only the two flags, then renames the
        ' table for callers that expect as_schedule_audit.
        Dim schedulerFields(2) As String
        Dim schedulerValues(2) As String
        schedulerFields(0) = "sConnectToken"
        schedulerFields(1) = "structure_only"
        schedulerFields(2) = "count_only"


        '''' Set Selection Values
        schedulerValues(0) = _connectToken.GetSqlAuthenticationConnectionString
        schedulerValues(1) = convertCountOnly(structure_only)
        schedulerValues(2) = convertCountOnly(count_only)

        Try
            Dim ds As DataSet = Me.getList("getAssetScheduleAuditList", schedulerFields, schedulerValues, row_count, Nothing, "")
            ' The result must contain q_belmemex_as_sched_audit, or the rename throws.
            ds.Tables("q_belmemex_as_sched_audit").TableName = "as_schedule_audit"

            Return ds
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ' returns the template sg_schedule_audit structure with no data in the data columns
    ' with schema information
    Public Function getSegmentScheduleAuditTemplate(Optional ByVal structure_only As Boolean = True, _
                                                Optional ByVal count_only As Boolean = False, _
                                Optional ByRef row_count As String = "") As DataSet

        ' Same template pattern against the getSegmentScheduleAuditList query, ending in a table
        ' named sg_schedule_audit.
        Dim schedulerFields(2) As String
        Dim schedulerValues(2) As String
        schedulerFields(0) = "sConnectToken"
        schedulerFields(1) = "structure_only"
        schedulerFields(2) = "count_only"


        '''' Set Selection Values
        schedulerValues(0) = _connectToken.GetSqlAuthenticationConnectionString
        schedulerValues(1) = convertCountOnly(structure_only)
        schedulerValues(2) = convertCountOnly(count_only)

        Try
            Dim ds As DataSet = Me.getList("getSegmentScheduleAuditList", schedulerFields, schedulerValues, row_count, Nothing, "")
            ' The result must contain q_belmemex_sg_sched_audit, or the rename throws.
            ds.Tables("q_belmemex_sg_sched_audit").TableName = "sg_schedule_audit"
            Return ds
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Passes both ids and both flags straight to getList and returns its result unrenamed and
    ''' undecoded.
    ''' </summary>
    Public Function getAsScheduleConfigItemOnAsScheduleConfigList(Optional ByVal as_sched_config_id As String = "", _
                                                                    Optional ByVal as_sched_config_item_id As String = "", _
                                                                    Optional ByVal count_only As Boolean = False, _
                                                                    Optional ByRef row_count As String = "", _
                                                                    Optional ByVal structure_only As Boolean = False) As DataSet
        Try
            Dim schedulerFields(4) As String
            Dim schedulerValues(4) As String
            schedulerFields(0) = "sConnectToken"
            schedulerFields(1) = "as_sched_config_id"
            schedulerFields(2) = "as_sched_config_item_id"
            schedulerFields(3) = "count_only"
            schedulerFields(4) = "structure_only"

            '''' Set Selection Values
            schedulerValues(0) = _connectToken.GetSqlAuthenticationConnectionString
            schedulerValues(1) = as_sched_config_id
            schedulerValues(2) = as_sched_config_item_id
            schedulerValues(3) = convertCountOnly(count_only)
            schedulerValues(4) = convertCountOnly(structure_only)

            Return Me.getList("getAsScheduleConfigItemOnAsScheduleConfigList", schedulerFields, schedulerValues, row_count, Nothing, "")

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Template twin of the reader above: same query, flags only, with the table renamed to
    ''' as_sched_config_items_on_as_sched_config.
    ''' </summary>
    Public Function getAsScheduleConfigItemOnAsScheduleConfigTemplate(Optional ByVal structure_only As Boolean = True, _
                                                                      Optional ByVal count_only As Boolean = False, _
                                                                      Optional ByRef row_count As String = "") As DataSet
        Try
            Dim schedulerFields(2) As String
            Dim schedulerValues(2) As String
            schedulerFields(0) = "sConnectToken"
            schedulerFields(1) = "structure_only"
            schedulerFields(2) = "count_only"

            '''' Set Selection Values
            schedulerValues(0) = _connectToken.GetSqlAuthenticationConnectionString
            schedulerValues(1) = convertCountOnly(structure_only)
            schedulerValues(2) = convertCountOnly(count_only)

            Dim ds As DataSet = Me.getList("getAsScheduleConfigItemOnAsScheduleConfigList", schedulerFields, schedulerValues, row_count, Nothing, "")
            ' The result must contain q_belmemex_as_sched_config_items_on_as_sched_config_list, or
            ' the rename throws.
            ds.Tables("q_belmemex_as_sched_config_items_on_as_sched_config_list").TableName = "as_sched_config_items_on_as_sched_config"
            Return ds
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Reads the ref_BelmeMex_schedule_audit_type reference table through getTableDataList instead
    ''' of a named query, so there is no filter and no row count.
    ''' </summary>
    Public Function getScheduleAuditTypeList() As DataSet
        ' get the contents of the reference table

        Try
            Dim ds As DataSet = Me.getTableDataList("ref_BelmeMex_schedule_audit_type", True, "")
            Return ds
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Filters by ru_type_code only and returns the result unrenamed and undecoded.
    ''' </summary>
    Public Function getEUTypeList(Optional ByVal ru_type_code As String = "", _
                                   Optional ByVal count_only As Boolean = False, _
                                   Optional ByRef row_count As String = "") As DataSet
        Try
            Dim schedulerFields(2) As String
            Dim schedulerValues(2) As String
            schedulerFields(0) = "sConnectToken"
            schedulerFields(1) = "ru_type_code"
            schedulerFields(2) = "count_only"

            '''' Set Selection Values
            schedulerValues(0) = _connectToken.GetSqlAuthenticationConnectionString
            schedulerValues(1) = ru_type_code
            schedulerValues(2) = convertCountOnly(count_only)

            Dim ds As DataSet = Me.getList("getEUTypeList", schedulerFields, schedulerValues, row_count, Nothing, "")
            Return ds

        Catch ex As Exception
            Throw ex
        End Try

    End Function
    'END Scheduling
#End Region

#Region "dbInfo"
    '------------------------------------------------------------------
    'Edit DB Info for a site
    '------------------------------------------------------------------
    Public Function editdbInfo(ByRef database_info_dataset As DataSet, Optional selected_site As String = "") As Boolean
		' Reports the outcome as a Boolean instead of throwing: any failure, in encryption or in
		' updateDB, is caught and becomes False.
		Dim rval As Boolean = False
		' GetChanges returns a copy holding only Modified rows, so added and deleted rows are not
		' saved, and the caller's dataset keeps its plain values and Modified states. With no
		' modified rows it returns Nothing, the DataSetName assignment then throws, and the method
		' returns False.
		Dim cds As DataSet = database_info_dataset.GetChanges(DataRowState.Modified)
		Try
            If General.isValidDataset(cds) Then
                Me.encryptDataColumn(cds, "data_value", "")
                ' acm_data_value is optional and is looked for only in the first table.
                If cds.Tables(0).Columns.Contains("acm_data_value") Then
                    Me.encryptDataColumn(cds, "acm_data_value", "")
                End If
            End If
			cds.DataSetName = "update_db_info"
			Me.updateDB("editdbInfo", cds, True, True, selected_site, True)
			' rval becomes True only once updateDB has returned without throwing.
			rval = True
		Catch ex As Exception
			rval = False
		End Try
		Return rval
    End Function

    'SITE TABLE
    '------------------------------------------------------------------
    'Edit site_schedule for a site
    '------------------------------------------------------------------
    Public Function editSiteSchedule(ByRef site_schedule_dataset As DataSet, Optional selected_site As String = "") As Boolean
        ' Mirrors editdbInfo, but instead of encrypting it turns the text in data_value back into
        ' bytes, undoing the decode done by getSiteScheduleList and getSiteScheduleTemplate.
        Dim rval As Boolean = False
        ' As in editdbInfo, only Modified rows are sent, and having no modified rows ends in
        ' False.
        Dim cds As DataSet = site_schedule_dataset.GetChanges(DataRowState.Modified)
        Try
            If General.isValidDataset(cds) Then
                ' The table must still be named site_schedule, the name the readers give it; under
                ' any other name the first table is encoded.
                Me.asciiEncodeDataColumn(cds, "data_value", "site_schedule")
            End If
            cds.DataSetName = "update_site_schedule"
            ' The call to updateDB uses the same trailing arguments as editdbInfo and differs only
            ' in the operation name and DataSetName.
            Me.updateDB("editSiteSchedule", cds, True, True, selected_site, True)
            rval = True
        Catch ex As Exception
            rval = False
        End Try
        Return rval
    End Function
    'END SITE TABLEs

    Private Sub asciiEncodeDataColumn(ByRef dataset_to_encode As DataSet, ByVal column_name As String, Optional ByVal table_name As String = "")
        ' Replaces a text column with a Byte() column of the same name holding each value's ASCII
        ' bytes: one byte per character, with characters above 127 becoming '?', so "café" is
        ' stored as 99,97,102,63 and reads back as "caf?". origDs keeps the reference passed in so
        ' the catch can hand the caller that same object.
        Dim origDs As DataSet = dataset_to_encode
        ' The temporary name is column_name plus _tmp, for example data_value_tmp; if the table
        ' already has such a column, Add throws before anything changes.
        Dim new_column_name As String = column_name & "_tmp"
        Dim dt As DataTable

        ' default ascii encoder
        Dim e() As Byte = New Byte(2) {}
        ' Create a new ASCIIEncoding.
        Dim ascii As ASCIIEncoding = New ASCIIEncoding()


        Try
            If General.isValidDataset(dataset_to_encode) Then

                ' An empty table_name, or one not found in the dataset, selects the first table.
                If table_name = "" Then
                    dt = dataset_to_encode.Tables(0)

                Else
                    If dataset_to_encode.Tables.Contains(table_name) Then
                        dt = dataset_to_encode.Tables(table_name)
                    Else
                        dt = dataset_to_encode.Tables(0)
                    End If
                End If

                ' A table without the column is left untouched, and this is not an error.
                If dt.Columns.Contains(column_name) Then

                    ' e is used only for its type, so the new column is typed Byte(); its three
                    ' elements are never read.
                    dt.Columns.Add(new_column_name, e.GetType)

                    For Each dr As DataRow In dt.Rows
                        ' DBNull cells are skipped and stay DBNull, the default of the new column.
                        If Not dr(column_name) Is DBNull.Value Then
                            ' With Option Strict Off the Object cell is bound at run time to
                            ' GetBytes(String).
                            dr(new_column_name) = ascii.GetBytes(dr(column_name))
                        End If
                    Next

                    ' Removing the original and renaming the copy keeps the name but moves the
                    ' column to the end of the column order, so code that reads columns by
                    ' position sees a new layout.
                    dt.Columns.Remove(column_name)
                    dt.Columns(new_column_name).ColumnName = column_name    ' reset the old column name.
                End If

            End If

        Catch ex As Exception
            ' The exception is swallowed and the caller keeps the same dataset object, including
            ' any column changes made before the failure.
            dataset_to_encode = origDs
        End Try
    End Sub
    Private Sub asciiDecodeDataColumn(ByRef dataset_to_encode As DataSet, ByVal column_name As String, Optional ByVal table_name As String = "")
        ' Inverse of asciiEncodeDataColumn: replaces a Byte() column with a text column of the
        ' same name, decoding each value as ASCII, so bytes 72,105 become "Hi".
        Dim origDs As DataSet = dataset_to_encode
        Dim new_column_name As String = column_name & "_tmp"
        Dim dt As DataTable

        ' default ascii encoder
        Dim e() As Byte = New Byte(2) {}
        ' Create a new ASCIIEncoding.
        Dim ascii As ASCIIEncoding = New ASCIIEncoding()


        Try
            ' An empty result (a template) gets its text column too, as the rows it will take are text.
            If dataset_to_encode IsNot Nothing AndAlso dataset_to_encode.Tables.Count > 0 Then

                If table_name = "" Then
                    dt = dataset_to_encode.Tables(0)

                Else
                    If dataset_to_encode.Tables.Contains(table_name) Then
                        dt = dataset_to_encode.Tables(table_name)
                    Else
                        dt = dataset_to_encode.Tables(0)
                    End If
                End If

                ' Same column swap as the encoder, in the opposite direction, and again skipped
                ' when the column is absent.
                If dt.Columns.Contains(column_name) Then

                    ' Columns.Add with only a name creates a String column.
                    dt.Columns.Add(new_column_name)

                    For Each dr As DataRow In dt.Rows
                        If Not dr(column_name) Is DBNull.Value Then
                            ' The cell must hold a Byte(); late binding picks GetString(Byte()) at
                            ' run time, and DBNull cells stay DBNull.
                            dr(new_column_name) = ascii.GetString(dr(column_name))
                        End If
                    Next

                    dt.Columns.Remove(column_name)
                    ' After the rename the text column sits last in the column order.
                    dt.Columns(new_column_name).ColumnName = column_name    ' reset the old column name.
                End If

            End If

        Catch ex As Exception
            ' As in the encoder, a failure is swallowed and the caller keeps the dataset it
            ' passed, in whatever state the failure left it.
            dataset_to_encode = origDs
        End Try
    End Sub

#End Region

End Class
End Namespace
