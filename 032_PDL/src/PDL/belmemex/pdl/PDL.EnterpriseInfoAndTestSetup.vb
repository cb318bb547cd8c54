' Retrieves and updates enterprise, agent, time-zone, test-setup, asset/segment and watch-list
' data. Each method builds two parallel string arrays, one of parameter names and one of values,
' with the connection string from _connectToken always first under "sConnectToken". It passes them
' with a web-method name to getList, processGetObjectRequest or updateDB and returns the resulting
' DataSet. A few methods go further: getdbInfo and getTZInfo decrypt or reset stored value
' columns, getWatchList ASCII-decodes one, and editTZInfo encrypts before writing.
' getEnterpriseLoggedOnInfo relies on getdbInfo having decrypted data_value into an XML document.
' Most methods rethrow errors, but getEnterpriseLoggedOnInfo, editTZInfo,
' getTestEventsByLastUpdated and the two global test-setup getters swallow them and return Nothing
' or False.
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Security.Principal
Imports System.Net.Mail
Imports System.Xml

Imports belmemex.util

Namespace PDL.belmemex.pdl
Partial Public Class PDL
    Implements ICloneable
#Region "  Enterprise/Site/Account "
    ''' <summary>
    ''' Builds a logged-on summary. When inclue_enterprise_table is True, it parses the XML held in
    ''' getdbInfo's first data_value into a one-row "enterprise_info" table, then merges in the
    ''' getAgentTypesLoggedOn list. When it is False, only that list is merged into an empty
    ''' DataSet. Any exception, such as a missing table or row, returns Nothing instead of throwing.
    ''' The default site value is passed through unchanged.
    ''' </summary>
    Public Function getEnterpriseLoggedOnInfo(Optional ByVal ag_role_db_site As String = "000003F0066FD34F", Optional ByVal ag_role_db_id As String = "0", Optional ByVal ag_role_type_code As String = "", Optional ByVal inclue_enterprise_table As Boolean = True) As DataSet
        Dim l_str_params_not_required As String()
        Dim l_str_params_not_required_value As String()
        ' Names and values are matched by position, so index i of one array pairs with index i of
        ' the other. Adding a parameter means adding to both arrays at the same index.
        l_str_params_not_required = {"sConnectToken", "ag_role_db_site", "ag_role_db_id", "ag_role_type_code"}
        l_str_params_not_required_value = {_connectToken.GetSqlAuthenticationConnectionString(), ag_role_db_site, ag_role_db_id, ag_role_type_code}
        Dim l_str_where As String = ""
        Dim l_dst_temp_get_enterprise_info As New DataSet
        Try
            If inclue_enterprise_table Then
                Dim l_dst_temp_getdbInfo As DataSet
                Dim l_str_row_count As String = ""
                ' count_only is False so data rows come back. getdbInfo also decrypts data_value,
                ' which is what lets the next lines parse it as XML rather than stored ciphertext.
                ' l_str_row_count only receives the ByRef count and is not read afterwards.
                l_dst_temp_get_enterprise_info = Me.getdbInfo(False, l_str_row_count)
                l_dst_temp_getdbInfo = New DataSet
                ' XmlNodeType.Document makes the reader parse the string as a complete XML
                ' document with no parser context.
                Dim l_xml_reader As New XmlTextReader(l_dst_temp_get_enterprise_info.Tables(0).Rows(0)("data_value").ToString, XmlNodeType.Document, Nothing)
                ' With no resolver, the reader does not fetch external DTDs or entities referenced
                ' by the stored XML.
                l_xml_reader.XmlResolver = Nothing
                l_dst_temp_getdbInfo.ReadXml(l_xml_reader)
                Dim l_datatable_enterprise_info As New System.Data.DataTable("enterprise_info")
                l_datatable_enterprise_info.Columns.Add("enterprise_id")
                l_datatable_enterprise_info.Columns.Add("enterprise_name")
                l_datatable_enterprise_info.Columns.Add("sites")
                l_datatable_enterprise_info.Columns.Add("seats")
                l_datatable_enterprise_info.Columns.Add("alotted_integration_accounts")
                Dim l_datarow_enterprise As DataRow
                l_datarow_enterprise = l_datatable_enterprise_info.NewRow
                ' The enterprise, sites and seats tables must each exist with a first row. If any
                ' is missing, control jumps to the Catch and the whole method returns Nothing.
                l_datarow_enterprise("enterprise_id") = l_dst_temp_getdbInfo.Tables("enterprise").Rows(0)("id").ToString
                l_datarow_enterprise("enterprise_name") = l_dst_temp_getdbInfo.Tables("enterprise").Rows(0)("name").ToString
                l_datarow_enterprise("sites") = l_dst_temp_getdbInfo.Tables("sites").Rows(0)("licensed").ToString
                l_datarow_enterprise("seats") = l_dst_temp_getdbInfo.Tables("seats").Rows(0)("licensed").ToString
                ' "0" stays in place when the XML has no integration_info table.
                l_datarow_enterprise("alotted_integration_accounts") = "0"
                If l_dst_temp_getdbInfo.Tables.Contains("integration_info") Then
                    l_datarow_enterprise("alotted_integration_accounts") = l_dst_temp_getdbInfo.Tables("integration_info").Rows(0)("alotted_accounts").ToString
                End If
                l_datatable_enterprise_info.Rows.Add(l_datarow_enterprise)
                ' AcceptChanges marks the new row Unchanged, so a later GetChanges on the returned
                ' DataSet does not report it as Added.
                l_datatable_enterprise_info.AcceptChanges()
                ' The getdbInfo result is discarded here, so the caller receives only the summary
                ' table plus whatever the merge adds, not the raw data_value row.
                l_dst_temp_get_enterprise_info = New DataSet
                l_dst_temp_get_enterprise_info.Tables.Add(l_datatable_enterprise_info)
            End If
            ' The empty l_str_where sits in the argument position that other calls use for the row
            ' count. Merge adds the agent-type tables beside enterprise_info.
            l_dst_temp_get_enterprise_info.Merge(Me.getList("getAgentTypesLoggedOn", l_str_params_not_required, l_str_params_not_required_value, l_str_where, Nothing, ""))
            l_dst_temp_get_enterprise_info.AcceptChanges()
        Catch ex As Exception
            l_dst_temp_get_enterprise_info = Nothing
        End Try
        Return l_dst_temp_get_enterprise_info
    End Function
    '!-- get instance information from the enterprise table
    Public Function getdbInfo(Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        ' getdbInfo looks only at the first row to decide what to do with data_value and
        ' acm_data_value, but decryptDataColumn and createNewStringColumn are given the whole
        ' DataSet and column name. For data_value, a non-empty value is decrypted, an empty string
        ' is reset, and DBNull is left as fetched. For acm_data_value, only a non-empty value is
        ' decrypted; DBNull and empty both lead to the reset.
        Dim l_str_params_not_required As String()
        Dim l_str_params_not_required_value As String()
        l_str_params_not_required = {"sConnectToken", "count_only"}
        ' convertCountOnly turns the Boolean into the string form sent as count_only. The same
        ' helper converts every other Boolean flag in this file.
        l_str_params_not_required_value = {_connectToken.GetSqlAuthenticationConnectionString(), convertCountOnly(count_only)}

        Try
            Dim l_dst_getDBInfo As New DataSet
            l_dst_getDBInfo = Me.getList("getdbInfo", l_str_params_not_required, l_str_params_not_required_value, row_count, Nothing, "")
            ' The column and row checks run only when General.isValidDataset accepts the result;
            ' otherwise the DataSet is returned exactly as fetched.
            If General.isValidDataset(l_dst_getDBInfo) Then
                If l_dst_getDBInfo.Tables(0).Columns.Contains("data_value") Then
                    If Not l_dst_getDBInfo.Tables(0).Rows(0).Item("data_value") Is System.DBNull.Value Then
                        If l_dst_getDBInfo.Tables(0).Rows(0)("data_value").ToString <> "" Then
                            Me.decryptDataColumn(l_dst_getDBInfo, "data_value", "")
                        Else
                            Me.createNewStringColumn(l_dst_getDBInfo, "data_value", True)
                        End If
                    End If
                End If
                If l_dst_getDBInfo.Tables(0).Columns.Contains("acm_data_value") Then
                    ' l_blencrypt starts True and is cleared only after a successful decrypt, so
                    ' the createNewStringColumn call below catches both DBNull and empty values.
                    Dim l_blencrypt As Boolean = True
                    If Not l_dst_getDBInfo.Tables(0).Rows(0).Item("acm_data_value") Is System.DBNull.Value Then
                        If l_dst_getDBInfo.Tables(0).Rows(0)("acm_data_value").ToString <> "" Then
                            Me.decryptDataColumn(l_dst_getDBInfo, "acm_data_value", "")
                            l_blencrypt = False
                        End If
                    End If
                    If l_blencrypt Then Me.createNewStringColumn(l_dst_getDBInfo, "acm_data_value", True)
                End If
            End If
            Return l_dst_getDBInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' agent_uuid is not sent to the server: all rows from getTZInfo come back, and agent_uuid only
    ''' filters them locally. For agent_uuid "A1" the filter is agent_uuid='A1', and the first
    ''' match's data_value decides between decrypting and resetting the whole column. With no match,
    ''' data_value is left as fetched.
    ''' </summary>
    Public Function getTZInfo(ByVal agent_uuid As String, Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Dim l_str_params_not_required As String()
        Dim l_str_params_not_required_value As String()
        l_str_params_not_required = {"sConnectToken", "count_only"}
        l_str_params_not_required_value = {_connectToken.GetSqlAuthenticationConnectionString(), convertCountOnly(count_only)}

        Try
            Dim l_dst_getTimeZoneInfo As New DataSet
            l_dst_getTimeZoneInfo = Me.getList("getTZInfo", l_str_params_not_required, l_str_params_not_required_value, row_count, Nothing, "")
            If General.isValidDataset(l_dst_getTimeZoneInfo) Then
                Dim l_dr_selected_rows As DataRow() = l_dst_getTimeZoneInfo.Tables(0).Select("agent_uuid='" & agent_uuid & "'")
                If l_dr_selected_rows.Length > 0 Then
                    If l_dr_selected_rows(0).Item("data_value").ToString <> "" Then
                        Me.decryptDataColumn(l_dst_getTimeZoneInfo, "data_value", "")
                    Else
                        Me.createNewStringColumn(l_dst_getTimeZoneInfo, "data_value", True)
                    End If
                End If
            End If
            Return l_dst_getTimeZoneInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Sends only rows in the Modified state: they are copied out, data_value is encrypted on the
    ''' copy, and the copy goes to updateDB. The result is True only if every step completes without
    ''' an exception.
    ''' </summary>
    Public Function editTZInfo(ByVal agent_uuid As String, ByRef timezone_info_dataset As DataSet, Optional ByVal selected_site As String = "") As Boolean
        editTZInfo = False
        ' GetChanges runs before the Try, so a Nothing timezone_info_dataset throws to the caller
        ' rather than returning False. GetChanges returns a separate copy, so encrypting it does
        ' not alter the caller's rows or their row states.
        Dim l_dataset_update As DataSet = timezone_info_dataset.GetChanges(DataRowState.Modified)
        Try
            Me.encryptDataColumn(l_dataset_update, "data_value", "")
            ' Only the change copy is renamed; the caller's DataSet keeps its own name.
            l_dataset_update.DataSetName = "update_tz_info"
            Me.updateDB("editTZInfo", l_dataset_update, True, True, selected_site, True)
            editTZInfo = True
        Catch ex As Exception
            editTZInfo = False
        End Try
    End Function
    ''' <summary>
    ''' Uses the same call pattern as getdbInfo but skips the decrypt and reset steps, so value
    ''' columns come back exactly as the server returns them.
    ''' </summary>
    Public Function getdbInfoTemplate(Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Dim l_str_params_not_required As String()
        Dim l_str_params_not_required_value As String()
        l_str_params_not_required = {"sConnectToken", "count_only"}
        l_str_params_not_required_value = {_connectToken.GetSqlAuthenticationConnectionString(), convertCountOnly(count_only)}

        Try
            Dim l_dst_getDBInfo As New DataSet
            l_dst_getDBInfo = Me.getList("getdbInfoTemplate", l_str_params_not_required, l_str_params_not_required_value, row_count, Nothing, "")
            Return l_dst_getDBInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    '!-- get agent information from the enterprise table
    Public Function getAgentInfoList(Optional ByVal agent_org_site As String = "", Optional ByVal agent_uuid_list As String = "", Optional ByVal instance As String = "", Optional ByVal max_gmt_event As String = "", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        ' max_gmt_event is sent under the parameter name MAX_GMT_LAST_UPD. Each name must stay at
        ' the same index as its value in the array below.
        Dim l_str_params_not_required As String()
        Dim l_str_params_not_required_value As String()
        l_str_params_not_required = {"sConnectToken", "agent_uuid_list", "instance", "MAX_GMT_LAST_UPD"}
        l_str_params_not_required_value = {_connectToken.GetSqlAuthenticationConnectionString(), agent_uuid_list, instance, max_gmt_event}

        Try
            Dim l_dst_getAgentInfo As New DataSet
            l_dst_getAgentInfo = Me.getList("getAgentInfoList", l_str_params_not_required, l_str_params_not_required_value, row_count, Nothing, "")
            Return l_dst_getAgentInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Returns the server's agent-info template as fetched, with the same count_only and row_count
    ''' handling as the other template getters.
    ''' </summary>
    Public Function getAgentInfoTemplate(Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Dim l_str_params_not_required As String()
        Dim l_str_params_not_required_value As String()
        l_str_params_not_required = {"sConnectToken", "count_only"}
        l_str_params_not_required_value = {_connectToken.GetSqlAuthenticationConnectionString(), convertCountOnly(count_only)}

        Try
            Dim l_dst_getAgentInfoTemplate As New DataSet
            l_dst_getAgentInfoTemplate = Me.getList("getAgentInfoTemplate", l_str_params_not_required, l_str_params_not_required_value, row_count, Nothing, "")
            Return l_dst_getAgentInfoTemplate
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Uses the same pattern as the agent template, calling the getTestProbeTemplate web method;
    ''' the local variable name is carried over from that method.
    ''' </summary>
    Public Function getTestProbeTemplate(Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Dim l_str_params_not_required As String()
        Dim l_str_params_not_required_value As String()
        l_str_params_not_required = {"sConnectToken", "count_only"}
        l_str_params_not_required_value = {_connectToken.GetSqlAuthenticationConnectionString(), convertCountOnly(count_only)}
        Try
            Dim l_dst_getAgentInfoTemplate As New DataSet
            l_dst_getAgentInfoTemplate = Me.getList("getTestProbeTemplate", l_str_params_not_required, l_str_params_not_required_value, row_count, Nothing, "")
            Return l_dst_getAgentInfoTemplate
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region
#Region "  Test Setup "
#Region "  Asset and Segment "
    ''' <summary>
    ''' Each of the asset/segment getters sends segment_site and count_only under the connection
    ''' token. They differ only in web-method name, plus results_limit in getSiteAssetWithUserTag.
    ''' </summary>
    Public Function getSiteAssetAndSegment(Optional ByVal segment_site As String = "", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Try
            Dim l_str_params() As String = {"sConnectToken", "segment_site", "count_only"}
            Dim l_str_values() As String = {_connectToken.GetSqlAuthenticationConnectionString(), segment_site, convertCountOnly(count_only)}
            Return Me.getList("getSiteAssetAndSegment", l_str_params, l_str_values, row_count, Nothing, "")
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Function getSiteAssetAndSegmentWithUserTag(Optional ByVal segment_site As String = "", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Try
            Dim l_str_params() As String = {"sConnectToken", "segment_site", "count_only"}
            Dim l_str_values() As String = {_connectToken.GetSqlAuthenticationConnectionString(), segment_site, convertCountOnly(count_only)}
            Return Me.getList("getSiteAssetAndSegmentWithUserTag", l_str_params, l_str_values, row_count, Nothing, "")
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Function getSiteAssetWithUserTag(Optional ByVal segment_site As String = "", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "", Optional ByVal results_limit As Integer = 0) As DataSet
        Try
            Dim l_str_params() As String = {"sConnectToken", "segment_site", "count_only", "results_limit"}
            ' CStr sends results_limit as text, so the default 0 goes out as "0" rather than being
            ' left out.
            Dim l_str_values() As String = {_connectToken.GetSqlAuthenticationConnectionString(), segment_site, convertCountOnly(count_only), CStr(results_limit)}
            Return Me.getList("getSiteAssetWithUserTag", l_str_params, l_str_values, row_count, Nothing, "")
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Function getSiteSegmentChildrenList(Optional ByVal segment_site As String = "", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Try
            Dim l_str_params() As String = {"sConnectToken", "segment_site", "count_only"}
            Dim l_str_values() As String = {_connectToken.GetSqlAuthenticationConnectionString(), segment_site, convertCountOnly(count_only)}
            Return Me.getList("getSiteSegmentChildrenList", l_str_params, l_str_values, row_count, Nothing, "")
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region
#Region "  Test Setup "
    ''' <summary>
    ''' lc_IsPending goes through convertCountOnly like count_only, so both flags reach the server
    ''' in the same string form. ws_url is passed to getList as the final argument, where most
    ''' methods here pass "".
    ''' </summary>
    Public Function getTestEventsByAssetList(ByVal asset_org_site As String, ByVal asset_UUID As String, Optional ByVal belmemex_tech_class_id As String = "", Optional ByVal baseline As String = "", Optional ByVal belmemex_as_sect_id As String = "", Optional ByVal test_type_id As String = "", Optional ByVal min_gmt_event As String = "", Optional ByVal max_gmt_event As String = "", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "", Optional ByVal ws_url As String = "", Optional ByVal lc_IsPending As Boolean = False) As DataSet
        'Since we already have ConnectToken, we don't need these parameters
        Try
            Dim l_str_params() As String = {"sConnectToken", "asset_org_site", "asset_UUID", "belmemex_tech_class_id", "baseline", "belmemex_as_sect_id", "test_type_id", "min_gmt_event", "max_gmt_event", "lc_IsPending", "count_only"}
            Dim l_str_values() As String = {_connectToken.GetSqlAuthenticationConnectionString(), "", asset_UUID, belmemex_tech_class_id, baseline, belmemex_as_sect_id, test_type_id, min_gmt_event, max_gmt_event, convertCountOnly(lc_IsPending), convertCountOnly(count_only)}
            Return Me.getList("getTestEventsByAssetList", l_str_params, l_str_values, row_count, Nothing, ws_url)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Function getTestEventsByAssetListForPDPExport(ByVal asset_UUID As String, Optional ByVal belmemex_tech_class_id As String = "", Optional ByVal baseline As String = "", Optional ByVal test_type_id_list As String = "", Optional ByVal top_tests As String = "", Optional ByVal measurement_source_condition As String = "", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        'Since we already have ConnectToken, we don't need these parameters
        Try
            ' Maps baseline to a parameter name and value. "1" sends baseline="1". "2" switches
            ' the name to include_baseline_test with value "1". "0" and any other input send
            ' baseline with an empty value.
            Dim l_str_baseline As String = "baseline"
            Dim l_str_baseline_condition As String = ""
            Select Case baseline
                Case "0"
                Case "1"
                    l_str_baseline_condition = baseline
                Case "2"
                    l_str_baseline = "include_baseline_test"
                    l_str_baseline_condition = "1"
            End Select
            ' The fourth name is a variable, so position 4 of both arrays carries whichever
            ' baseline form was chosen above.
            Dim l_str_params() As String = {"sConnectToken", "asset_UUID", "belmemex_tech_class_id", l_str_baseline, "test_type_id_list", "top_tests", "measurement_source_condition", "count_only"}
            Dim l_str_values() As String = {_connectToken.GetSqlAuthenticationConnectionString(), asset_UUID, belmemex_tech_class_id, l_str_baseline_condition, test_type_id_list, top_tests, measurement_source_condition, convertCountOnly(count_only)}
            Return Me.getList("getTestEventsByAssetListForPDPExport", l_str_params, l_str_values, row_count, Nothing, "")
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Applies the same baseline mapping as the export variant and adds MIN_GMT_EVENT and
    ''' MAX_GMT_EVENT before count_only.
    ''' </summary>
    Public Function getTestEventsByAssetListForDataSync(ByVal asset_UUID As String, Optional ByVal belmemex_tech_class_id As String = "", Optional ByVal baseline As String = "", Optional ByVal test_type_id_list As String = "", Optional ByVal top_tests As String = "", Optional ByVal measurement_source_condition As String = "", Optional ByVal MIN_GMT_EVENT As String = "", Optional ByVal MAX_GMT_EVENT As String = "", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        'Since we already have ConnectToken, we don't need these parameters
        Try
            Dim l_str_baseline As String = "baseline"
            Dim l_str_baseline_condition As String = ""
            Select Case baseline
                Case "0"
                Case "1"
                    l_str_baseline_condition = baseline
                Case "2"
                    l_str_baseline = "include_baseline_test"
                    l_str_baseline_condition = "1"
            End Select
            Dim l_str_params() As String = {"sConnectToken", "asset_UUID", "belmemex_tech_class_id", l_str_baseline, "test_type_id_list", "top_tests", "measurement_source_condition", "MIN_GMT_EVENT", "MAX_GMT_EVENT", "count_only"}
            Dim l_str_values() As String = {_connectToken.GetSqlAuthenticationConnectionString(), asset_UUID, belmemex_tech_class_id, l_str_baseline_condition, test_type_id_list, top_tests, measurement_source_condition, MIN_GMT_EVENT, MAX_GMT_EVENT, convertCountOnly(count_only)}
            ' This calls the web method named getTestEventsByAssetListForPDPExport, with the two
            ' time-range parameters added to the list.
            Return Me.getList("getTestEventsByAssetListForPDPExport", l_str_params, l_str_values, row_count, Nothing, "")
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function getTestEventEntry(Optional ByVal asset_uuid As String = "", Optional ByVal test_event_uuid As String = "", Optional ByVal belmemex_tech_class_id As String = "", Optional ByVal baseline As String = "", Optional ByVal belmemex_as_sect_id As String = "", Optional ByVal test_type_id As String = "", Optional ByVal min_gmt_event As String = "", Optional ByVal max_gmt_event As String = "", Optional ByVal not_in_eac_task_queue As Boolean = False, Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        'Since we already have ConnectToken, we don't need these parameters

        Try
            ' test_event_uuid is sent as UUID, and min_gmt_event and max_gmt_event are sent as
            ' min_gmt_alarm and max_gmt_alarm. not_in_eac_task_queue is converted the same way as
            ' count_only.
            Dim l_params As String() = {"sConnectToken", "asset_UUID", "UUID", "belmemex_tech_class_id", "baseline", "belmemex_as_sect_id", "test_type_id", "min_gmt_alarm", "max_gmt_alarm", "not_in_eac_task_queue", "count_only"}
            Dim l_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(), asset_uuid, test_event_uuid, belmemex_tech_class_id, baseline, belmemex_as_sect_id, test_type_id, min_gmt_event, max_gmt_event, convertCountOnly(not_in_eac_task_queue), convertCountOnly(count_only)}
            Return Me.getList("getTestEventEntry", l_params, l_values, row_count, Nothing, "")
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Takes no count_only or row_count; the count getList fills is kept in a local and discarded.
    ''' The function result is preset to Nothing, so any exception returns Nothing rather than
    ''' throwing.
    ''' </summary>
    Public Function getTestEventsByLastUpdated(ByVal asset_org_site As String, ByVal asset_UUID As String, Optional ByVal belmemex_tech_class_id As String = "", Optional ByVal baseline As String = "", Optional ByVal belmemex_as_sect_id As String = "", Optional ByVal test_type_id As String = "", Optional ByVal min_gmt_event As String = "", Optional ByVal max_gmt_event As String = "", Optional ByVal gmt_last_updated As String = "") As DataSet
        getTestEventsByLastUpdated = Nothing
        Dim l_str_params_not_required As String()
        Dim l_str_params_not_required_value As String()

        Try
            l_str_params_not_required = {"sConnectToken", "asset_org_site", "asset_UUID", "belmemex_tech_class_id", "baseline", "belmemex_as_sect_id", "test_type_id", "min_gmt_event", "max_gmt_event", "gmt_last_updated"}
            l_str_params_not_required_value = {_connectToken.GetSqlAuthenticationConnectionString(), "", asset_UUID, belmemex_tech_class_id, baseline, belmemex_as_sect_id, test_type_id, min_gmt_event, max_gmt_event, gmt_last_updated}
            Dim l_str_row_count As String = ""
            getTestEventsByLastUpdated = Me.getList("getTestEventsByLastUpdated", l_str_params_not_required, l_str_params_not_required_value, l_str_row_count, Nothing, "")

        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Uses processGetObjectRequest instead of getList. asset_org_site is always sent as an empty
    ''' string, whatever the caller passes.
    ''' </summary>
    Public Function getTestSetupDatasetByAsset(ByVal asset_org_site As String, ByVal asset_UUID As String, Optional ByVal tech_class_id As String = "", Optional ByVal test_type_id As String = "", Optional ByVal belmemex_as_sect_id As String = "", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Try
            Dim l_str_params() As String = {"sConnectToken", "asset_org_site", "asset_UUID", "tech_class_id", "test_type_id", "belmemex_as_sect_id", "count_only"}
            Dim l_str_values() As String = {_connectToken.GetSqlAuthenticationConnectionString(), "", asset_UUID, tech_class_id, test_type_id, belmemex_as_sect_id, convertCountOnly(count_only)}
            Return Me.processGetObjectRequest("getTestSetupDatasetByAsset", l_str_params, l_str_values, row_count, Nothing, "")
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' The result is preset to Nothing and the Catch is empty, so a failed request returns Nothing
    ''' to the caller.
    ''' </summary>
    Public Function getTestSetupBelmeMexGlobalByAsTypeList(ByVal belmemex_as_type_id As String, Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        getTestSetupBelmeMexGlobalByAsTypeList = Nothing
        Dim l_str_params As String() = {"sConnectToken", "belmemex_as_type_id", "count_only"}
        Dim l_str_values As String() = {_connectToken.GetSqlAuthenticationConnectionString, belmemex_as_type_id, convertCountOnly(count_only)}

        Try
            getTestSetupBelmeMexGlobalByAsTypeList = Me.getList("getTestSetupBelmeMexGlobalByAsTypeList", l_str_params, l_str_values, row_count, Nothing, "")
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Takes no row_count of its own; a local empty string fills that argument. Failures return
    ''' Nothing, as in the method above.
    ''' </summary>
    Public Function getTestSetupBelmeMexGlobal(ByVal belmemex_g_ts_id As String) As DataSet
        getTestSetupBelmeMexGlobal = Nothing
        Dim l_str_params As String() = {"sConnectToken", "belmemex_g_ts_id"}
        Dim l_str_values As String() = {_connectToken.GetSqlAuthenticationConnectionString, belmemex_g_ts_id}
        Dim l_str_row_count As String = ""

        Try
            getTestSetupBelmeMexGlobal = Me.processGetObjectRequest("getTestSetupBelmeMexGlobal", l_str_params, l_str_values, l_str_row_count, Nothing, "")
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Sends probe_id and count_only through processGetObjectRequest and rethrows any failure.
    ''' </summary>
    Public Function getTestProbeDataset(Optional ByVal probe_id As String = "", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Dim l_str_params As String() = {"sConnectToken", "probe_id", "count_only"}
        Dim l_str_values As String() = {_connectToken.GetSqlAuthenticationConnectionString, probe_id, convertCountOnly(count_only)}

        Try
            Return Me.processGetObjectRequest("getTestProbeDataset", l_str_params, l_str_values, row_count, Nothing, "")
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

    Public Function getTestLocationDatasetByAsset(ByVal asset_org_site As String, ByVal asset_uuid As String, Optional ByVal test_type_id As String = "", Optional ByVal belmemex_as_sect_id As String = "", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As System.Data.DataSet
        ' As in getTestSetupDatasetByAsset, asset_org_site is sent as an empty string and the
        ' request goes through processGetObjectRequest.
        Dim l_str_params As String() = {"sConnectToken", "asset_org_site", "asset_uuid", "test_type_id", "belmemex_as_sect_id", "count_only"}
        Dim l_str_values As String() = {_connectToken.GetSqlAuthenticationConnectionString, "", asset_uuid, test_type_id, belmemex_as_sect_id, convertCountOnly(count_only)}
        Try
            Return Me.processGetObjectRequest("getTestLocationDatasetByAsset", l_str_params, l_str_values, row_count, Nothing, "")
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region
#Region "Watch List"

    ''' <summary>
    ''' Uses ArrayLists because the parameter count depends on omit_raw_data. When it is True, the
    ''' web method becomes getWatchListList and structure_only is not sent. Otherwise structure_only
    ''' is appended last. Both paths ASCII-decode data_value afterwards.
    ''' </summary>
    Public Function getWatchList(Optional ByVal watch_list_id As String = "", Optional ByVal belmemex_agent_uuid As String = "", Optional ByVal structure_only As Boolean = False, Optional ByVal omit_raw_data As Boolean = False, Optional ByVal count_only As Boolean = False) As DataSet
        Dim l_arry_param_key As New ArrayList
        l_arry_param_key.AddRange({"sConnectToken", "watch_list_id", "belmemex_agent_uuid", "count_only"})
        Dim l_arry_param_value As New ArrayList
        l_arry_param_value.AddRange({_connectToken.GetSqlAuthenticationConnectionString, watch_list_id, belmemex_agent_uuid, convertCountOnly(count_only)})
        Dim l_str_row_count As String = ""
        Dim l_str_web_method_name As String = "getWatchList"

        If omit_raw_data Then
            l_str_web_method_name = "getWatchListList"
        Else
            l_arry_param_key.Add("structure_only")
            l_arry_param_value.Add(convertCountOnly(structure_only))
        End If

        Dim l_dst_data As DataSet

        Try
            ' ToArray with the type of l_str_row_count, which is String, turns both lists into
            ' String() arrays. Names and values stay paired by insertion order.
            l_dst_data = getList(l_str_web_method_name, l_arry_param_key.ToArray(l_str_row_count.GetType), l_arry_param_value.ToArray(l_str_row_count.GetType), l_str_row_count, Nothing, "")
            ' Decoding runs on the result of either web method; the call is the same whether
            ' getWatchList or getWatchListList was used.
            Me.asciiDecodeDataColumn(l_dst_data, "data_value", "")
        Catch ex As Exception
            Throw ex
        End Try

        Return l_dst_data
    End Function

    Public Function getWatchListTemplate() As DataSet
        Try
            ' omit_raw_data keeps its default of False, which ensures structure_only=True is
            ' actually sent to the getWatchList web method.
            Return getWatchList(structure_only:=True)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

End Class
End Namespace
