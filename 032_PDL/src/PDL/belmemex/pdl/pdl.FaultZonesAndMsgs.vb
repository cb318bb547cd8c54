' Serves named data requests for BelmeMex fault zones, user fault zone text, Mloc base type
' descriptions and messages, using the shared request helpers of the PDL class. Each read builds
' two parallel arrays, attribute names and values, whose first pair is always sConnectToken and
' the SQL connection string from _connectToken. It then passes them with a request name to getList
' or processGetObjectRequest and returns Nothing if any exception reaches it. Create methods send
' only the Added rows of the caller's dataset to insertIntoDB, and edit methods copy each table's
' changes into a new dataset for updateDB. Message reads decode data_value after fetching, editMsg
' can encode it before writing, and removeMsgBlobByAsset builds its own XML request and lets
' failures escape as exceptions.
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Xml
Imports System.Data.SqlClient
Imports Util.uniArray
Imports belmemex.util
Namespace PDL.belmemex.pdl
Partial Public Class PDL
    Implements ICloneable

#Region "get methods list"
    ''' <summary>
    ''' Names and values are matched by position, so test_type_id pairs with the caller's filter and
    ''' count_only with the text convertCountOnly makes from the Boolean. An omitted test_type_id
    ''' goes out as an empty string. row_count is ByRef and is handed straight to getList, so a
    ''' caller that passes a variable reads back whatever getList puts there.
    ''' </summary>
    Public Function getBelmeMexPreTestMsgList(Optional ByVal test_type_id As String = "",
                                   Optional ByVal count_only As Boolean = False,
                                   Optional ByRef row_count As String = "") As DataSet
        Dim rtnds As DataSet


        Dim attribute_names() = {"sConnectToken", "test_type_id", "count_only"}
        Dim aparam() = {_connectToken.GetSqlAuthenticationConnectionString, test_type_id, convertCountOnly(count_only)}

        Try
            ' getList errors do not reach the caller; it only sees Nothing, so it must check the
            ' result before touching Tables.
            rtnds = getList("getBelmeMexPreTestMsgList", attribute_names, aparam, row_count)
        Catch ex As Exception
            rtnds = Nothing
        End Try

        Return rtnds

    End Function
    ''' <summary>
    ''' Both filters default to empty strings and are sent even when empty. getList gets no
    ''' row_count argument here, so the caller cannot learn a count from this call.
    ''' </summary>
    Public Function getBelmeMexFaultZoneList(Optional ByVal belmemex_as_type_id As String = "",
                            Optional ByVal faultzone_id As String = "") As DataSet
        Dim rtnds As DataSet


        Dim attribute_names() = {"sConnectToken", "belmemex_as_type_id", "faultzone_id"}
        Dim aparam() = {_connectToken.GetSqlAuthenticationConnectionString, belmemex_as_type_id, faultzone_id}

        Try
            rtnds = getList("getBelmeMexFaultZoneList", attribute_names, aparam)
        Catch ex As Exception
            rtnds = Nothing
        End Try

        Return rtnds

    End Function
    ''' <summary>
    ''' Single-filter read; an omitted belmemex_as_type_id is sent as an empty string rather than
    ''' left out of the request.
    ''' </summary>
    Public Function getBelmemexMlocBaseTypeList(Optional ByVal belmemex_as_type_id As String = "") As DataSet
        Dim rtnds As DataSet


        Dim attribute_names() = {"sConnectToken", "belmemex_as_type_id"}
        Dim aparam() = {_connectToken.GetSqlAuthenticationConnectionString, belmemex_as_type_id}

        Try
            rtnds = getList("getBelmemexMlocBaseTypeList", attribute_names, aparam)
        Catch ex As Exception
            rtnds = Nothing
        End Try

        Return rtnds

    End Function
    ''' <summary>
    ''' The parameter order here is faultzone_id, belmemex_as_type_id, severity_rank, which differs
    ''' from getBelmeMexFaultZoneList. The attribute names follow this order, so callers passing
    ''' arguments by position must use it too.
    ''' </summary>
    Public Function getBelmeMexFaultZoneRecList(Optional ByVal faultzone_id As String = "",
                            Optional ByVal belmemex_as_type_id As String = "",
                            Optional ByVal severity_rank As String = "") As DataSet
        Dim rtnds As DataSet


        Dim attribute_names() = {"sConnectToken", "faultzone_id", "belmemex_as_type_id", "severity_rank"}
        Dim aparam() = {_connectToken.GetSqlAuthenticationConnectionString, faultzone_id, belmemex_as_type_id, severity_rank}

        Try
            rtnds = getList("getBelmeMexFaultZoneRecList", attribute_names, aparam)
        Catch ex As Exception
            rtnds = Nothing
        End Try

        Return rtnds

    End Function
    ''' <summary>
    ''' Fetches through processGetObjectRequest rather than getList. row_count is local, so any
    ''' count written into it is dropped when the method returns.
    ''' </summary>
    Public Function getUserFaultZoneTextTemplate(Optional ByVal user_g_aa_id As String = "",
                             Optional ByVal faultzone_id As String = "") As DataSet
        Dim row_count As String = ""


        Dim attribute_names() = {"sConnectToken", "user_g_aa_id", "faultzone_id", "structure_only", "count_only"}
        ' The integer literals are converted into this String array, so structure_only is sent as
        ' "1" and count_only as "0". The fourth and fifth names pair with these two values by
        ' position.
        Dim aparam() As String = {_connectToken.GetSqlAuthenticationConnectionString, user_g_aa_id, faultzone_id, 1, 0}

        Dim rtnds As DataSet
        Try
            rtnds = processGetObjectRequest("getUserFaultZoneTextTemplate", attribute_names, aparam, row_count)
        Catch ex As Exception
            Return Nothing
        End Try

        Return rtnds

    End Function
    ''' <summary>
    ''' Inserts only rows the caller added, not modified or deleted ones, and returns True only if
    ''' insertIntoDB reports success.
    ''' </summary>
    Public Function createUserFaultZoneText(ByRef incoming_dataset As DataSet,
                            ByVal selected_site As String) As Boolean
        Dim change_dataset As DataSet
        Dim rtnval As Boolean = False
        Dim mthd_nm As String = "createUserFaultZoneText"

        'determine the rows that have been added
        change_dataset = incoming_dataset.GetChanges(DataRowState.Added)

        'Allow for the possibility of a text def that has no attributes
        If isValidDataset(change_dataset) = False Then
            ' When isValidDataset rejects the change set, for example when GetChanges found no
            ' added rows, insertIntoDB is never called and the caller gets False.
            Return rtnval
        End If
        Try
            ' GetChanges returned a separate DataSet, so renaming it leaves the caller's
            ' DataSetName alone. Nothing here accepts changes, so the caller's rows stay in the
            ' Added state after a successful insert.
            change_dataset.DataSetName = "insert_user_faultzone_text"
            ' selected_site is forwarded unchanged, and the two skipped arguments take
            ' insertIntoDB's own defaults.
            rtnval = insertIntoDB(mthd_nm, change_dataset, Nothing, , , True, 1, selected_site)
        Catch ex As Exception
            rtnval = False
        End Try

        Return rtnval

    End Function
    ''' <summary>
    ''' Takes the same three filters, in the same order, as getBelmeMexFaultZoneRecList and differs
    ''' only in the request name sent to getList.
    ''' </summary>
    Public Function getBelmeMexFaultZoneDescList(Optional ByVal faultzone_id As String = "",
                                            Optional ByVal belmemex_as_type_id As String = "",
                                            Optional ByVal severity_rank As String = "") As DataSet
        Dim rtnds As DataSet


        Dim attribute_names() = {"sConnectToken", "faultzone_id", "belmemex_as_type_id", "severity_rank"}
        Dim aparam() = {_connectToken.GetSqlAuthenticationConnectionString, faultzone_id, belmemex_as_type_id, severity_rank}

        Try
            rtnds = getList("getBelmeMexFaultZoneDescList", attribute_names, aparam)
        Catch ex As Exception
            rtnds = Nothing
        End Try

        Return rtnds

    End Function

    ''' <summary>
    ''' user_g_aa_id has no default and must be supplied. data_definition_dataset goes to getList as
    ''' its fifth argument, and the row_count slot is left at getList's default.
    ''' </summary>
    Public Function getUserFaultzoneText(ByVal user_g_aa_id As String,
                        Optional ByVal faultzone_id As String = "",
                        Optional ByVal data_definition_dataset As DataSet = Nothing) As DataSet

        Dim attribute_names() = {"sConnectToken", "user_g_aa_id", "faultzone_id"}
        Dim aparam() As String = {_connectToken.GetSqlAuthenticationConnectionString, user_g_aa_id, faultzone_id, 1}
        Dim rtnds As DataSet

        Try
            rtnds = getList("getUserFaultzoneText", attribute_names, aparam, , data_definition_dataset)
        Catch ex As Exception
            Return Nothing
        End Try

        Return rtnds

    End Function

    ''' <summary>
    ''' Same shape as getUserFaultzoneText; only the request name sent to getList differs.
    ''' </summary>
    Public Function getUserFaultzoneDesc(ByVal user_g_aa_id As String,
                        Optional ByVal faultzone_id As String = "",
                        Optional ByVal data_definition_dataset As DataSet = Nothing) As DataSet

        Dim attribute_names() = {"sConnectToken", "user_g_aa_id", "faultzone_id"}
        Dim aparam() As String = {_connectToken.GetSqlAuthenticationConnectionString, user_g_aa_id, faultzone_id, 1}
        Dim rtnds As DataSet

        Try
            rtnds = getList("getUserFaultzoneDesc", attribute_names, aparam, , data_definition_dataset)
        Catch ex As Exception
            Return Nothing
        End Try

        Return rtnds

    End Function
    ''' <summary>
    ''' Adds severity_rank as a third filter. An empty string is sent when it is omitted, the same
    ''' as the other optional filters.
    ''' </summary>
    Public Function getUserFaultzoneRec(ByVal user_g_aa_id As String,
        Optional ByVal faultzone_id As String = "",
        Optional ByVal severity_rank As String = "",
        Optional ByVal data_definition_dataset As DataSet = Nothing) As DataSet

        Dim attribute_names() = {"sConnectToken", "user_g_aa_id", "faultzone_id", "severity_rank"}
        Dim aparam() As String = {_connectToken.GetSqlAuthenticationConnectionString, user_g_aa_id, faultzone_id, severity_rank, 1}
        Dim rtnds As DataSet

        Try
            rtnds = getList("getUserFaultzoneRec", attribute_names, aparam, , data_definition_dataset)
        Catch ex As Exception
            Return Nothing
        End Try

        Return rtnds

    End Function
#End Region
#Region "edit or create methods"
    ''' <summary>
    ''' Sends the rec table's changes first and the desc table's second. updateDB results are not
    ''' inspected, so True means only that neither step threw, including when neither table had
    ''' changes.
    ''' </summary>
    Public Function editUserFaultzoneText(ByRef user_faultzone_text_dataset As DataSet,
                            ByVal selected_site As String) As Boolean
        Dim rtnval As Boolean = False
        Try

            Dim return_dataset As DataSet

            Dim data_table_ref As DataTable = user_faultzone_text_dataset.Tables("q_user_faultzone_rec")
            Dim change_dataset = copyTableChangesToNewDataset(data_table_ref, "update_user_faultzone_rec")
            ' An empty change set comes back with no tables, so updateDB is called only when the
            ' rec table has something to send.
            If change_dataset.Tables.Count > 0 Then
                updateDB("editUserFaultzoneRec",
                                                change_dataset,
                                                True,
                                                True,
                                                selected_site)
            End If
            ' The variables are reused for the desc table. If this step throws, the method returns
            ' False even though the rec update has already been issued.
            data_table_ref = user_faultzone_text_dataset.Tables("q_user_faultzone_desc")
            change_dataset = copyTableChangesToNewDataset(data_table_ref, "update_user_faultzone_desc")
            If change_dataset.Tables.Count > 0 Then
                updateDB("editUserFaultzoneDesc",
                                                change_dataset,
                                                True,
                                                True,
                                                selected_site)
            End If
            rtnval = True
        Catch ex As Exception
            rtnval = False
        End Try

        Return rtnval
    End Function
    ''' <summary>
    ''' Hands the caller's whole dataset to updateDB without first filtering it down to changed
    ''' rows, unlike editUserFaultzoneText. True means updateDB did not throw.
    ''' </summary>
    Public Function editUserMlocBaseTypeDesc(ByRef user_mloc_desc_dataset As DataSet,
                        ByVal selected_site As String) As Boolean
        Dim rtnval As Boolean = False
        Try

            updateDB("editUserMlocBaseTypeDesc",
                                            user_mloc_desc_dataset,
                                            True,
                                            True,
                                            selected_site)
            rtnval = True
        Catch ex As Exception
            rtnval = False
        End Try

        Return rtnval
    End Function
#Region "UserMlocBaseTypeDesc"

    ''' <summary>
    ''' Both filters are optional and sent as empty strings when omitted. The request name and
    ''' filters pair by position as in the other list reads.
    ''' </summary>
    Public Function getBelmeMexMlocBaseTypeDescList(Optional ByVal belmemex_as_type_id As String = "",
                                            Optional ByVal belmemex_mloc_base_type_id As String = "") As DataSet
        Dim rtnds As DataSet


        Dim attribute_names() = {"sConnectToken", "belmemex_as_type_id", "belmemex_mloc_base_type_id"}
        Dim aparam() = {_connectToken.GetSqlAuthenticationConnectionString, belmemex_as_type_id, belmemex_mloc_base_type_id}

        Try
            rtnds = getList("getBelmeMexMlocBaseTypeDescList", attribute_names, aparam)
        Catch ex As Exception
            rtnds = Nothing
        End Try

        Return rtnds

    End Function

    ''' <summary>
    ''' Unlike getUserFaultZoneTextTemplate, a failure is reported through Debug.DisplayError. The
    ''' method then returns rtnds, which is still Nothing because it was initialised that way and
    ''' the assignment never completed.
    ''' </summary>
    Public Function getUserMlocBaseTypeDescTemplate(Optional ByVal user_g_aa_id As String = "",
                                            Optional ByVal belmemex_mloc_base_type_id As String = "") As DataSet
        Dim row_count As String = ""
        Dim rtnds As DataSet = Nothing

        Dim attribute_names() = {"sConnectToken", "user_g_aa_id", "belmemex_mloc_base_type_id", "structure_only", "count_only"}
        ' As in the fault zone template, 1 and 0 become the strings "1" and "0" for structure_only
        ' and count_only.
        Dim aparam() As String = {_connectToken.GetSqlAuthenticationConnectionString, user_g_aa_id, belmemex_mloc_base_type_id, 1, 0}
        Try
            rtnds = processGetObjectRequest("getUserMlocBaseTypeDescTemplate", attribute_names, aparam, row_count)
        Catch ex As Exception
            Debug.DisplayError(ex, "Error pdo 1880")
        End Try

        Return rtnds

    End Function
    ''' <summary>
    ''' Same flow as createUserFaultZoneText. Only the Added rows are taken, they are renamed
    ''' insert_user_mloc_base_type_desc, and they are passed to insertIntoDB with selected_site.
    ''' False comes back when there is nothing valid to insert or when the insert throws.
    ''' </summary>
    Public Function createUserMlocBaseTypeDesc(ByRef incoming_dataset As DataSet,
                            ByVal selected_site As String) As Boolean
        Dim change_dataset As DataSet
        Dim rtnval As Boolean = False
        Dim mthd_nm As String = "createUserMlocBaseTypeDesc"

        'determine the rows that have been added
        change_dataset = incoming_dataset.GetChanges(DataRowState.Added)

        'Allow for the possibility of a text def that has no attributes
        If isValidDataset(change_dataset) = False Then
            Return rtnval
        End If
        Try
            change_dataset.DataSetName = "insert_user_mloc_base_type_desc"
            ' The caller's rows are not accepted afterwards, so calling again with the same
            ' dataset would resend the same added rows.
            rtnval = insertIntoDB(mthd_nm, change_dataset, Nothing, , , True, 1, selected_site)
        Catch ex As Exception
            rtnval = False
        End Try

        Return rtnval

    End Function
    ''' <summary>
    ''' Unlike getUserFaultzoneText, user_g_aa_id is optional here. data_definition_dataset is
    ''' forwarded to getList in its fifth position.
    ''' </summary>
    Public Function getUserMlocBaseTypeDescList(Optional ByVal user_g_aa_id As String = "",
                                            Optional ByVal belmemex_mloc_base_type_id As String = "",
                                            Optional ByVal data_definition_dataset As DataSet = Nothing) As DataSet
        Dim rtnds As DataSet


        Dim attribute_names() = {"sConnectToken", "user_g_aa_id", "belmemex_mloc_base_type_id"}
        Dim aparam() = {_connectToken.GetSqlAuthenticationConnectionString, user_g_aa_id, belmemex_mloc_base_type_id}

        Try
            rtnds = getList("getUserMlocBaseTypeDescList", attribute_names, aparam, , data_definition_dataset)
        Catch ex As Exception
            rtnds = Nothing
        End Try

        Return rtnds

    End Function

#End Region

#Region "msg methods"

    ''' <summary>
    ''' rstat_type_code defaults to "1", so an omitted value still filters on that code rather than
    ''' sending an empty string. The date bounds are sent as the caller's strings without parsing
    ''' here.
    ''' </summary>
    Public Function getMsgList(Optional ByVal msg_class_id As String = "",
                               Optional ByVal msg_type_id As String = "",
                               Optional ByVal org_agent_site As String = "",
                               Optional ByVal agent_uuid As String = "",
                               Optional ByVal min_gmt_created As String = "",
                               Optional ByVal max_gmt_created As String = "",
                               Optional ByVal rstat_type_code As String = "1") As DataSet
        Dim rtnds As DataSet


        ' Seven names pair with the seven values in the next line; adding a filter means inserting
        ' it at the same index in both arrays.
        Dim attribute_names() = {"sConnectToken", "msg_class_id", "msg_type_id", "agent_uuid", "min_gmt_created", "max_gmt_created", "rstat_type_code"}
        Dim aparam() = {_connectToken.GetSqlAuthenticationConnectionString, msg_class_id, msg_type_id, agent_uuid, min_gmt_created, max_gmt_created, rstat_type_code}
        Dim row_count As String = ""

        Try
            rtnds = getList("getMsgList", attribute_names, aparam, row_count)
        Catch ex As Exception
            rtnds = Nothing
        End Try

        Return rtnds

    End Function

    ''' <summary>
    ''' The whole message_UUIDs string is sent as one value under the UUID attribute. Its content is
    ''' passed through unchanged.
    ''' </summary>
    Public Function getExistingMsgListWithReplacementMsgIds(ByVal message_UUIDs As String) As DataSet
        Dim rtnds As DataSet
        Dim attribute_names() = {"sConnectToken", "UUID"}
        Dim aparam() = {_connectToken.GetSqlAuthenticationConnectionString, message_UUIDs}
        Dim row_count As String = ""

        Try
            rtnds = getList("getExistingMsgListWithReplacementMsgIds", attribute_names, aparam, row_count)
        Catch ex As Exception
            rtnds = Nothing
        End Try

        Return rtnds

    End Function

    ''' <summary>
    ''' Sends its argument under the same UUID attribute as getExistingMsgListWithReplacementMsgIds;
    ''' only the request name differs.
    ''' </summary>
    Public Function getExistingMsgListWithReplacementMsgIdsUsingMsgIDs(ByVal msg_UUIDs As String) As DataSet
        Dim rtnds As DataSet
        Dim attribute_names() = {"sConnectToken", "UUID"}
        Dim aparam() = {_connectToken.GetSqlAuthenticationConnectionString, msg_UUIDs}
        Dim row_count As String = ""

        Try
            rtnds = getList("getExistingMsgListWithReplacementMsgIdsUsingMsgIDs", attribute_names, aparam, row_count)
        Catch ex As Exception
            rtnds = Nothing
        End Try

        Return rtnds

    End Function

    ''' <summary>
    ''' Uses processGetObjectRequest rather than getList and, like getMsgList, defaults
    ''' rstat_type_code to "1". row_count is local, so any count is discarded.
    ''' </summary>
    Public Function getAssetMsgList(Optional ByVal asset_org_site As String = "",
                                    Optional ByVal site_code As String = "",
                                    Optional ByVal asset_UUID As String = "",
                                Optional ByVal msg_type_id As String = "",
                                Optional ByVal org_agent_site As String = "",
                                Optional ByVal agent_uuid As String = "",
                                Optional ByVal min_gmt_created As String = "",
                                Optional ByVal max_gmt_created As String = "",
                                Optional ByVal rstat_type_code As String = "1") As DataSet

        ' Nine names pair with nine values. Note that site_code comes before asset_org_site here,
        ' although the parameter list has them in the reverse order.
        Dim attribute_names() = {"sConnectToken", "site_code", "asset_org_site", "asset_UUID", "msg_type_id", "agent_uuid", "min_gmt_created", "max_gmt_created", "rstat_type_code"}
        Dim aparam() = {_connectToken.GetSqlAuthenticationConnectionString, site_code, "", asset_UUID, msg_type_id, agent_uuid, min_gmt_created, max_gmt_created, rstat_type_code}
        Dim row_count As String = ""
        Dim rtnds As DataSet
        Try
            rtnds = processGetObjectRequest("getAssetMsgList", attribute_names, aparam, row_count)
        Catch ex As Exception
            Return Nothing
        End Try

        Return rtnds

    End Function

    ''' <summary>
    ''' message_UUID is required. count_only and row_count follow the same pattern as
    ''' getBelmeMexPreTestMsgList.
    ''' </summary>
    Public Function getMsgBlobDataList(ByVal message_UUID As String,
                                       Optional ByVal count_only As Boolean = False,
                                       Optional ByRef row_count As String = "") As DataSet
        ' convertCountOnly turns the Boolean into the value sent for count_only. row_count is
        ' passed ByRef through to getList.
        Dim rtnds As DataSet


        Dim attribute_names() = {"sConnectToken", "UUID", "count_only"}
        Dim aparam() = {_connectToken.GetSqlAuthenticationConnectionString, message_UUID, convertCountOnly(count_only)}

        Try
            rtnds = getList("getMsgBlobDataList", attribute_names, aparam, row_count)
        Catch ex As Exception
            rtnds = Nothing
        End Try

        Return rtnds

    End Function

    ''' <summary>
    ''' Same pattern as getMsgBlobDataList but keyed by asset. The request name sent is
    ''' getMsgBlobDataListByAsset, with a capital B.
    ''' </summary>
    Public Function getMsgBlobDataListbyAsset(ByVal asset_org_site As String,
                                              ByVal asset_UUID As String,
                                       Optional ByVal count_only As Boolean = False,
                                       Optional ByRef row_count As String = "") As DataSet
        Dim rtnds As DataSet

        Dim attribute_names() = {"sConnectToken", "asset_org_site", "asset_UUID", "count_only"}
        Dim aparam() = {_connectToken.GetSqlAuthenticationConnectionString, "", asset_UUID, convertCountOnly(count_only)}

        Try
            rtnds = getList("getMsgBlobDataListByAsset", attribute_names, aparam, row_count)
        Catch ex As Exception
            rtnds = Nothing
        End Try

        Return rtnds

    End Function

    ''' <summary>
    ''' Same arrays and flow as getMsgBlobDataListbyAsset; only the request name
    ''' getScheduleMsgBlobDataList differs.
    ''' </summary>
    Public Function getScheduleMsgBlobDataList(ByVal asset_org_site As String,
                                              ByVal asset_UUID As String,
                                       Optional ByVal count_only As Boolean = False,
                                       Optional ByRef row_count As String = "") As DataSet
        Dim rtnds As DataSet

        Dim attribute_names() = {"sConnectToken", "asset_org_site", "asset_UUID", "count_only"}
        Dim aparam() = {_connectToken.GetSqlAuthenticationConnectionString, "", asset_UUID, convertCountOnly(count_only)}

        Try
            rtnds = getList("getScheduleMsgBlobDataList", attribute_names, aparam, row_count)
        Catch ex As Exception
            rtnds = Nothing
        End Try

        Return rtnds

    End Function

    ''' <summary>
    ''' Same arrays and flow as getScheduleMsgBlobDataList, with the request name
    ''' getScheduleAuditMsgBlobDataList.
    ''' </summary>
    Public Function getScheduleAuditMsgBlobDataList(ByVal asset_org_site As String,
                                              ByVal asset_UUID As String,
                                       Optional ByVal count_only As Boolean = False,
                                       Optional ByRef row_count As String = "") As DataSet
        Dim rtnds As DataSet

        Dim attribute_names() = {"sConnectToken", "asset_org_site", "asset_UUID", "count_only"}
        Dim aparam() = {_connectToken.GetSqlAuthenticationConnectionString, "", asset_UUID, convertCountOnly(count_only)}

        Try
            rtnds = getList("getScheduleAuditMsgBlobDataList", attribute_names, aparam, row_count)
        Catch ex As Exception
            rtnds = Nothing
        End Try

        Return rtnds

    End Function
    ''' <summary>
    ''' data_definition_dataset is ByRef and goes straight to processGetObjectRequest, so the caller
    ''' sees any reference that call assigns to it.
    ''' </summary>
    Public Function getMsg(ByVal msg_UUID As String, Optional ByRef data_definition_dataset As DataSet = Nothing) As DataSet
        Dim rtnds As DataSet
        Dim attribute_names() = {"sConnectToken", "UUID"}
        Dim aparam() = {_connectToken.GetSqlAuthenticationConnectionString, msg_UUID}
        Dim row_count As String = ""

        Try
            rtnds = processGetObjectRequest("getMsg", attribute_names, aparam, row_count, data_definition_dataset)
            ' data_value in q_belmemex_msg is decoded after the fetch. editMsg runs
            ' asciiEncodeDataColumn on the same column before writing the message table. An
            ' exception while decoding discards the fetched data and the method returns Nothing.
            unicodeDecodeDataColumn(rtnds, "data_value", "q_belmemex_msg")
        Catch ex As Exception
            rtnds = Nothing
        End Try

        Return rtnds

    End Function

    ''' <summary>
    ''' Same filters and arrays as getAssetMsgList. It also forwards data_definition_dataset and
    ''' decodes the result.
    ''' </summary>
    Public Function getMsgByAsset(Optional ByVal asset_org_site As String = "",
                                  Optional ByVal site_code As String = "",
                                  Optional ByVal asset_UUID As String = "",
                                Optional ByVal msg_type_id As String = "",
                                Optional ByVal org_agent_site As String = "",
                                Optional ByVal agent_uuid As String = "",
                                Optional ByVal min_gmt_created As String = "",
                                Optional ByVal max_gmt_created As String = "",
                                Optional ByVal rstat_type_code As String = "1",
                                Optional ByRef data_definition_dataset As DataSet = Nothing) As DataSet

        Dim attribute_names() = {"sConnectToken", "site_code", "asset_org_site", "asset_UUID", "msg_type_id", "agent_uuid", "min_gmt_created", "max_gmt_created", "rstat_type_code"}
        Dim aparam() = {_connectToken.GetSqlAuthenticationConnectionString, site_code, "", asset_UUID, msg_type_id, agent_uuid, min_gmt_created, max_gmt_created, rstat_type_code}
        Dim row_count As String = ""
        Dim rtnds As DataSet
        Try
            rtnds = processGetObjectRequest("getMsgByAsset", attribute_names, aparam, row_count, data_definition_dataset)
            ' Decoding here matches getMsg, so both message reads give callers data_value in the
            ' same form that editMsg encodes on the way back.
            unicodeDecodeDataColumn(rtnds, "data_value", "q_belmemex_msg")
        Catch ex As Exception
            Return Nothing
        End Try

        Return rtnds

    End Function

    ''' <summary>
    ''' Walks five tables in list order, message first and blob data last, and sends each one's
    ''' changes with its own updateDB call. An exception stops the loop, so tables earlier in the
    ''' order may already have been sent while the method returns False. True means no exception,
    ''' even when no table had changes.
    ''' </summary>
    Public Function editMsg(ByRef message_dataset As DataSet,
                            Optional ByVal selected_site As String = "",
                            Optional ByVal encode_message_data_value_entry As Boolean = True) As Boolean
        Dim rtnval As Boolean = False

        Dim change_dataset As DataSet = message_dataset.GetChanges(DataRowState.Modified)
        Dim return_dataset As DataSet
        Dim data_table_ref As DataTable
        Dim upd_method_nm As String
        Dim cnt As Integer

        ' table_nm_lst and data_table_name_key are matched by position: entry i of the first names
        ' the update method and entry i of the second names the local table that feeds it. For i =
        ' 2, rows changed in q_belmemex_msg_num_data are sent with "update_msg_num_data". Keep both
        ' lists the same length and order.
        Dim table_nm_lst() = {"message",
                                "asset_msgs",
                                "msg_num_data",
                                "msg_chr_data",
                                "msg_blob_data"}
        Dim data_table_name_key() = {"q_belmemex_msg",
                                "q_belmemex_asset_msg_list",
                                "q_belmemex_msg_num_data",
                                "q_belmemex_msg_chr_data",
                                "q_belmemex_msg_blob_data_list"}
        Try

            ' Each pass turns one local table into a change set named after its update method, for
            ' example "update_msg_chr_data" for index 3.
            For cnt = 0 To table_nm_lst.Length - 1
                upd_method_nm = "update_" & table_nm_lst(cnt)
                data_table_ref = message_dataset.Tables(data_table_name_key(cnt))
                return_dataset = copyTableChangesToNewDataset(data_table_ref, upd_method_nm)
                ' A change set with no tables, or with an empty first table, is skipped, so
                ' unchanged tables cause no updateDB call.
                If return_dataset.Tables.Count > 0 Then
                    If return_dataset.Tables(0).Rows.Count > 0 Then
                        ' Only the message table's data_value is encoded. With the flag set to
                        ' False, that column is sent exactly as the caller's rows hold it.
                        If encode_message_data_value_entry = True Then
                            If table_nm_lst(cnt) = "message" Then
                                asciiEncodeDataColumn(return_dataset, "data_value")
                            End If
                        End If
                        ' The request name is rebuilt from the same list entry, so it always
                        ' equals upd_method_nm and the change set's own name.
                        updateDB("update_" & table_nm_lst(cnt),
                           return_dataset,
                           True,
                           True,
                           selected_site)
                    End If
                End If
            Next
            rtnval = True
        Catch ex As Exception
            rtnval = False
        End Try

        Return rtnval

    End Function

    ''' <summary>
    ''' Looks up one blob entry by msg_blob_data_id. row_count is passed ByRef to getList as in the
    ''' other blob reads.
    ''' </summary>
    Public Function getMsgBlobData(ByVal msg_blob_data_id As String,
                                   Optional ByRef row_count As String = "") As DataSet
        Dim rtnds As DataSet


        Dim attribute_names() = {"sConnectToken", "msg_blob_data_id"}
        Dim aparam() = {_connectToken.GetSqlAuthenticationConnectionString, msg_blob_data_id}

        Try
            rtnds = getList("getMsgBlobData", attribute_names, aparam, row_count)
        Catch ex As Exception
            rtnds = Nothing
        End Try

        Return rtnds

    End Function


    ''' -------------------------------------------------------------------------------------------
    ''' <summary>
    '''   removes all msg blobs (schedules) for an asset
    ''' </summary>
    ''' <param name="asset_org_site"></param>
    ''' <param name="asset_UUID"></param>
    ''' <returns></returns>
    ''' -------------------------------------------------------------------------------------------
    Public Function removeMsgBlobByAsset(ByVal asset_org_site As String,
                                        ByVal asset_UUID As String) As Boolean

        ' method_nm fills the interface attribute and names the request node. The SOAP call below
        ' repeats the same text as a literal, so renaming the request means changing both.
        Dim method_nm As String = "removeMsgBlobByAsset"
        Dim attr_nms() = {"interface", "sConnectToken"}
        Dim attr_vals() = {method_nm, _connectToken.GetSqlAuthenticationConnectionString}

        ' The request document is built before the Try, so an exception here, or in the dataset
        ' and node building below, reaches the caller directly.
        Dim doc As XmlDocument = buildInterfaceReqXML("belmemex_interface", method_nm, attr_nms, attr_vals)

        ' The payload is a one-table, one-row DataSet serialised with GetXml, giving a blob_data
        ' element that carries the asset_org_site and asset_UUID columns.
        Dim reqDS As New DataSet
        reqDS.Tables.Add("blob_data")
        reqDS.Tables("blob_data").Columns.Add("asset_org_site")
        reqDS.Tables("blob_data").Columns.Add("asset_UUID")
        Dim req_row As DataRow
        req_row = reqDS.Tables("blob_data").NewRow

        req_row("asset_org_site") = ""
        req_row("asset_UUID") = asset_UUID
        reqDS.Tables("blob_data").Rows.Add(req_row)
        ' The serialised payload is handed to buildNode with the node name
        ' removeMsgBlobByAsset_req and the section name data.
        buildNode(doc, method_nm & "_req", "data", reqDS.GetXml)

        Try
            Dim rtnstring As String
            ' isWebServices selects the transport. The SOAP path passes the connection string
            ' again; the direct path calls _PDS. Both return an XML node, and only its InnerXml is
            ' checked.
            If _connectToken.isWebServices = True Then
                rtnstring = _ISOAP.runSoapInterface(
                        "removeMsgBlobByAsset",
                        doc,
                        "",
                        _connectToken.GetSqlAuthenticationConnectionString).InnerXml
            Else
                rtnstring = _PDS.removeMsgBlobByAsset(doc).InnerXml
            End If
            ' The returned text goes through the web-service check first and the status check
            ' second. If neither throws, the method reaches its Return True.
            checkForWebServicesReturnValues(rtnstring)
            checkReturnStatus(rtnstring)
        Catch ex As Exception
            ' Unlike the other methods in this class part, failures here surface as exceptions
            ' rather than as a False or Nothing result, so callers need their own handler.
            Throw ex
        End Try

        Return True

    End Function

#End Region

#End Region

End Class
End Namespace
