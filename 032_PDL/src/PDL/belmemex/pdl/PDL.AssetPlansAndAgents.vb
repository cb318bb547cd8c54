' Provides the PDL class's read and insert calls for asset plans, user plans, setup templates,
' agents, agent sites, agent groups and agent roles, all against a remote belmemex interface. Each
' public method packs its arguments into two parallel string arrays, always led by the
' "sConnectToken" name paired with _connectToken's SQL authentication connection string. It then
' hands them to getList, processGetObjectRequest or insertIntoDB. getList and getTableData build
' the request XML, route it through _ISOAP or _PDS according to _connectToken.isWebServices, check
' the reply, and build the dataset and optional data definition from it. Some callers then decrypt
' columns or rename a table. On failure, callers variously rethrow, return Nothing, log through
' Debug.DisplayError and return an empty DataSet, or return False.
Option Explicit On

Imports BELMEMEX.util
Imports System.Data.SqlClient
Imports System.Linq
Imports System.Text.RegularExpressions

Namespace PDL.belmemex.pdl
    'CONVERSION and Error Handling Complete  Tuesday, April 19, 2011
    Partial Public Class PDL
        Implements ICloneable

#Region "prpoerty declarations"

#End Region

#Region "User Plan Functions"

        ''' <summary>
        ''' Asks processGetObjectRequest for the user plan with the given user_g_ts_id. The answer
        ''' is the full rows, or only a count when count_only is set.
        ''' </summary>
        Public Function getUserTSByTmpID(ByVal user_g_ts_id As String,
                                         Optional ByVal count_only As Boolean = False,
                                         Optional ByRef row_count As String = "") As DataSet
            Try
                ' The names and values are matched by position, so both arrays must keep the same
                ' order and length.
                Dim pnames() = New String() {"sConnectToken", "user_g_ts_id", "count_only"}
                Dim pvals() = New String() {_connectToken.GetSqlAuthenticationConnectionString(), user_g_ts_id, convertCountOnly(count_only)}
                ' The trailing Nothing and "" go to processGetObjectRequest's last two parameters,
                ' so no data definition dataset is requested here.
                Return processGetObjectRequest("getUserTSByTmpID", pnames, pvals, row_count, Nothing, "")
            Catch ex As Exception
                ' Any failure, including one from the connection token, reaches the caller as
                ' Nothing rather than as an exception, so callers must test the result before
                ' using it.
                Return Nothing
            End Try
        End Function

#End Region

#Region "Asset Plan Functions"

#Region "Global Asset Plan"
        ''' <summary>
        ''' Reads the global asset plan template for one belmemex_g_aa_id through
        ''' processGetObjectRequest. Any exception is rethrown to the caller.
        ''' </summary>
        Public Function getGlobalAATemplate(ByVal belmemex_g_aa_id As String,
                                       Optional ByVal count_only As Boolean = False,
                                       Optional ByRef row_count As String = "",
                                       Optional ByRef data_definition_dataset As DataSet = Nothing) As DataSet
            Try
                Dim pnames() = New String() {"sConnectToken", "belmemex_g_aa_id", "count_only"}
                Dim pvals() = New String() {_connectToken.GetSqlAuthenticationConnectionString(), belmemex_g_aa_id, convertCountOnly(count_only)}
                ' row_count and data_definition_dataset are forwarded from the caller's own ByRef
                ' arguments, so whatever processGetObjectRequest leaves in them reaches the
                ' caller.
                Return processGetObjectRequest("getGlobalAATemplate", pnames, pvals, row_count, data_definition_dataset, "")
            Catch ex As Exception
                Throw ex
            End Try
        End Function


        ''' <summary>
        ''' Reads the user asset plan template through getList, sending only the connection string
        ''' and the count_only flag.
        ''' </summary>
        Public Function getUserAATemplate(Optional ByVal count_only As Boolean = False,
                                          Optional ByRef row_count As String = "",
                                          Optional ByRef data_definition_dataset As DataSet = Nothing) As DataSet
            Try
                Dim pnames() = New String() {"sConnectToken", "count_only"}
                ' With count_only False, convertCountOnly supplies the value the interface
                ' receives for the full-row request.
                Dim pvals() = New String() {_connectToken.GetSqlAuthenticationConnectionString(), convertCountOnly(count_only)}
                ' Goes through getList and passes the caller's data definition dataset along.
                Return getList("getUserAATemplate", pnames, pvals, row_count, data_definition_dataset)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Builds a belmemex_interface request, sends it through the SOAP "getList" or _PDS.getList,
        ''' checks the reply, and builds the result dataset. Results are always translated into the
        ''' system language.
        ''' </summary>
        Private Function getList(ByVal interface_name As String,
                                 ByVal parameter_names() As String,
                                 ByVal parameter_values() As String,
                                 Optional ByRef row_count As String = "",
                                 Optional ByVal data_definition_dataset As DataSet = Nothing,
                                 Optional ByVal ws_url As String = "") As DataSet

            Try
                Dim dsx As System.Data.DataSet
                ' The request is one XmlDocument whose root is named "belmemex_interface" and
                ' carries interface_name and the paired parameter arrays. Both transports below
                ' receive the same document.
                Dim reqXmlDoc As System.Xml.XmlDocument = _
                    buildInterfaceReqXML("belmemex_interface", interface_name, parameter_names, parameter_values)
                Dim replyXml As String = ""

                ' The transport is chosen per call from _connectToken, so the same method serves
                ' both modes without any other change.
                If _connectToken.isWebServices Then
                    ' ws_url is used only on this branch. No caller in this file passes it, so it
                    ' is always empty here.
                    replyXml = _ISOAP.runSoapInterface("getList", reqXmlDoc, ws_url,
                                                       _connectToken.GetSqlAuthenticationConnectionString()).InnerXml
                Else
                    ' In direct mode the request goes to _PDS.getList and never touches _ISOAP.
                    replyXml = _PDS.getList(reqXmlDoc).InnerXml
                End If


                ' The reply is checked before any dataset is built, so an error reply stops here
                ' with an exception instead of producing a partial dataset.
                checkForWebServicesReturnValues(replyXml)

                'Data Dataset
                dsx = New System.Data.DataSet
                ' row_count is passed down from the caller's ByRef chain, so any count
                ' buildReturnDataset writes reaches the public method's caller.
                dsx = buildReturnDataset(replyXml, row_count)


                'Data Definition Dataset
                If Not data_definition_dataset Is Nothing Then
                    ' data_definition_dataset is ByVal, so buildDataDefinition can fill the object
                    ' the caller passed, but a replacement object would not reach the caller.
                    ' Passing Nothing skips this step.
                    buildDataDefinition(replyXml, data_definition_dataset)
                End If

                ' translate value in system language
                dsx = Global.belmemex.util.MultiLang.TranslateDataset(dsx)

                ' The dataset returned is the one from TranslateDataset, not the one
                ' buildReturnDataset produced.
                Return dsx
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Works like getList but calls the "getTableDataList" operation. It always sends an empty
        ''' web-service URL, and it lets the caller turn off translation through translate_results.
        ''' </summary>
        Private Function getTableData(ByVal interface_name As String,
                                      ByVal parameter_names() As String,
                                      ByVal parameter_values() As String,
                                      Optional ByRef row_count As String = "",
                                      Optional ByVal data_definition_dataset As DataSet = Nothing,
                                      Optional ByVal translate_results As Boolean = True) As DataSet
            Try
                Dim dsx As System.Data.DataSet
                Dim reqXmlDoc As System.Xml.XmlDocument =
                buildInterfaceReqXML("belmemex_interface", interface_name, parameter_names, parameter_values)
                Dim replyXml As String = ""

                ' Same transport switch as getList, driven by the same _connectToken flag.
                If _connectToken.isWebServices Then
                    replyXml =
                    _ISOAP.runSoapInterface(
                        "getTableDataList", reqXmlDoc, "", _connectToken.GetSqlAuthenticationConnectionString()).InnerXml
                Else
                    replyXml = _PDS.getTableDataList(reqXmlDoc).InnerXml
                End If

                ' Error replies are raised here, before row_count or the data definition are
                ' touched.
                checkForWebServicesReturnValues(replyXml)

                'Data Dataset
                dsx = New System.Data.DataSet
                dsx = buildReturnDataset(replyXml, row_count)


                'Data Definition Dataset
                If Not data_definition_dataset Is Nothing Then
                    buildDataDefinition(replyXml, data_definition_dataset)
                End If


                ' translate value in system language
                If translate_results Then
                    ' With translate_results True, the default, the result matches getList's
                    ' behaviour.
                    Return Global.belmemex.util.MultiLang.TranslateDataset(dsx)
                Else


                    ' With translate_results False, the dataset is returned exactly as
                    ' buildReturnDataset built it.
                    Return dsx
                End If


            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Lists global asset plan templates for one asset through getList, filtered by the asset
        ''' UUID, the plan id, the test type and the section id. Exceptions are rethrown.
        ''' </summary>
        Public Function getAAGlobalTempByAssetList(ByVal asset_org_site As String, ByVal asset_UUID As String, ByVal belmemex_g_aa_id As String, ByVal test_type_id As String, ByVal belmemex_as_sect_id As String,
                                Optional ByVal count_only As Boolean = False,
                                Optional ByRef row_count As String = "") As DataSet
            Try

                ' The seven names pair with the seven values below position by position, ending
                ' with count_only.
                Dim pnames() = New String() {"sConnectToken", "asset_org_site", "asset_UUID", "belmemex_g_aa_id", "test_type_id", "belmemex_as_sect_id", "count_only"}
                Dim pvals() = New String() {_connectToken.GetSqlAuthenticationConnectionString(), "", asset_UUID, belmemex_g_aa_id, test_type_id, belmemex_as_sect_id, convertCountOnly(count_only)}
                Return getList("getAAGlobalTempByAssetList", pnames, pvals, row_count)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Lists global asset plans by asset type through getList. When belmemex_g_aa_id is omitted
        ''' it is sent as an empty string.
        ''' </summary>
        Public Function getAAPDMAGlobalByAsTypeList(ByVal as_db_site As String,
                                                    ByVal as_db_id As String,
                                                    ByVal as_type_code As String,
                                                    Optional ByVal belmemex_g_aa_id As String = "",
                                                    Optional ByVal count_only As Boolean = False,
                                                    Optional ByRef row_count As String = "") As DataSet
            Try
                ' The three as_db_site, as_db_id and as_type_code values go through together, so
                ' the interface receives the full asset type key.
                Dim pnames() = {"sConnectToken", "as_db_site", "as_db_id", "as_type_code", "belmemex_g_aa_id", "count_only"}
                Dim pvals() = {_connectToken.GetSqlAuthenticationConnectionString(), as_db_site, as_db_id, as_type_code, belmemex_g_aa_id, convertCountOnly(count_only)}
                Return getList("getAAPDMAGlobalByAsTypeList", pnames, pvals, row_count)
            Catch ex As Exception
                Throw ex
            End Try
        End Function
#End Region ' Global Asset Plan

#Region "Asset Plan"
        ''' <summary>
        ''' Lists asset plan groups for one asset through getList, filtered by test type and
        ''' section. Exceptions are rethrown.
        ''' </summary>
        Public Function getAAGrpByAssetList(ByVal asset_org_site As String, ByVal asset_UUID As String, ByVal test_type_id As String, ByVal belmemex_as_sect_id As String,
                                Optional ByVal count_only As Boolean = False,
                                Optional ByRef row_count As String = "") As DataSet
            Try
                Dim pnames() = New String() {"sConnectToken", "asset_org_site", "asset_UUID", "test_type_id", "belmemex_as_sect_id", "count_only"}
                Dim pvals() = New String() {_connectToken.GetSqlAuthenticationConnectionString(), "", asset_UUID, test_type_id, belmemex_as_sect_id, convertCountOnly(count_only)}
                Return getList("getAAGrpByAssetList", pnames, pvals, row_count)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Lists asset plan groups for an asset type, keyed by site, id and type code, then
        ''' filtered by test type and section.
        ''' </summary>
        Public Function getAAGrpByAssetTypeList(ByVal as_db_site As String, ByVal as_db_id As String, ByVal as_type_code As String, ByVal test_type_id As String, ByVal belmemex_as_sect_id As String,
                                Optional ByVal count_only As Boolean = False,
                                Optional ByRef row_count As String = "") As DataSet
            Try
                Dim pnames() = New String() {"sConnectToken", "as_db_site", "as_db_id", "as_type_code", "test_type_id", "belmemex_as_sect_id", "count_only"}
                Dim pvals() = New String() {_connectToken.GetSqlAuthenticationConnectionString(), as_db_site, as_db_id, as_type_code, test_type_id, belmemex_as_sect_id, convertCountOnly(count_only)}
                Return getList("getAAGrpByAssetTypeList", pnames, pvals, row_count)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Lists measuring locations for asset plans. Every filter is optional and travels as an
        ''' empty string when omitted, so a call with no arguments sends three empty filters.
        ''' </summary>
        Public Function getAAMlocsByBelmemexList(Optional ByVal belmemex_g_aa_id As String = "", Optional ByVal test_type_id As String = "", Optional ByVal belmemex_as_sect_id As String = "",
                              Optional ByVal count_only As Boolean = False,
                              Optional ByRef row_count As String = "") As DataSet
            Try
                Dim pnames() = New String() {"sConnectToken", "belmemex_g_aa_id", "test_type_id", "belmemex_as_sect_id", "count_only"}
                Dim pvals() = New String() {_connectToken.GetSqlAuthenticationConnectionString(), belmemex_g_aa_id, test_type_id, belmemex_as_sect_id, convertCountOnly(count_only)}
                Return getList("getAAMlocsByBelmemexList", pnames, pvals, row_count)
            Catch ex As Exception
                Throw ex
            End Try
        End Function
#End Region

        ''' <summary>
        ''' Lists user asset plans for an asset type through getList, then renames its list table as
        ''' the comment inside explains.
        ''' </summary>
        Public Function getAAUserByAsTypeList(ByVal as_db_site As String, ByVal as_db_id As String, ByVal as_type_code As String, Optional ByVal agent_site As String = "",
                             Optional ByVal count_only As Boolean = False,
                             Optional ByRef row_count As String = "") As DataSet
            Try
                ' The agent_site argument travels under the parameter name "by_agent_site", not
                ' "agent_site".
                Dim pnames() = New String() {"sConnectToken", "as_db_site", "as_db_id", "as_type_code", "by_agent_site", "count_only"}
                Dim pvals() = New String() {_connectToken.GetSqlAuthenticationConnectionString(), as_db_site, as_db_id, as_type_code, agent_site, convertCountOnly(count_only)}
                Dim dsx As DataSet = getList("getAAUserByAsTypeList", pnames, pvals, row_count)
                Dim dtb As DataTable = dsx.Tables("q_belmemex_aa_by_user_global_list")
                ' Renames the list table to q_belmemex_aa_by_user_global. When the reply has no
                ' such table, for example a count-only reply, the dataset is returned as it came.
                If Not dtb Is Nothing Then dtb.TableName = "q_belmemex_aa_by_user_global"
                Return dsx
            Catch ex As Exception
                Throw ex
            End Try
        End Function


        ''' <summary>
        ''' Sends user_g_aa_id to the "getAAUserByAsTypeList" interface through getList and returns
        ''' that dataset as it came. The table rename done in getAAUserByAsTypeList is not applied.
        ''' </summary>
        Public Function getAAUserList(ByVal user_g_aa_id As String,
                             Optional ByVal count_only As Boolean = False,
                             Optional ByRef row_count As String = "") As DataSet
            Try
                Dim pnames() = New String() {"sConnectToken", "user_g_aa_id", "count_only"}
                Dim pvals() = New String() {_connectToken.GetSqlAuthenticationConnectionString(), user_g_aa_id, convertCountOnly(count_only)}
                Dim dsx As DataSet = getList("getAAUserByAsTypeList", pnames, pvals, row_count)
                Return dsx
            Catch ex As Exception
                Throw ex
            End Try
        End Function

#End Region

#Region "BelmeMex Template Functions"


#Region "Notification Template"

        ''' <summary>
        ''' Lists agents for one site through getList. There is no Try block, so any exception from
        ''' the connection token or getList reaches the caller directly.
        ''' </summary>
        Public Function getAgentBySiteList(Optional ByVal agent_site As String = "", Optional ByRef row_count As String = "") As DataSet

            ' No count_only parameter is sent, unlike most calls in this file.
            Dim pnames() = New String() {"sConnectToken", "org_agent_site"}
            Dim pvals() = New String() {_connectToken.GetSqlAuthenticationConnectionString(), agent_site}

            Return getList("getAgentBySiteList", pnames, pvals, row_count)

        End Function
#End Region ' Notification Template


#Region "Setup Template"

        ''' <summary>
        ''' Reads the setup template for an asset type through getList and rethrows any exception.
        ''' </summary>
        Public Function getBelmeMexTsSetupByAsType(ByVal as_db_site As String, ByVal as_db_id As String, ByVal as_type_code As String) As DataSet

            Try
                Dim pnames() = New String() {"sConnectToken", "as_db_site", "as_db_id", "as_type_code"}
                Dim pvals() = New String() {_connectToken.GetSqlAuthenticationConnectionString(), as_db_site, as_db_id, as_type_code}

                ' The literal "" fills getList's ByRef row_count, so VB passes a temporary and any
                ' count written back is discarded.
                Return getList("getBelmeMexTsSetupByAsType", pnames, pvals, "")
            Catch ex As Exception
                Throw ex
            End Try
        End Function


#End Region ' Setup Template

#Region "Agent Template"


        ' created to merge getAgentList and getAgent

        Public Function getAgentList(Optional ByVal belmemex_agent_group_id As String = "",
                            Optional ByVal org_agent_site As String = "",
                                Optional ByVal agent_uuid As String = "",
                                Optional ByVal rstat_type_code As String = "1",
                                 Optional ByVal structure_only As Boolean = False,
                                Optional ByVal count_only As Boolean = False,
                                Optional ByRef row_count As String = "") As DataSet
            ' Merges agent listing and single-agent lookup into one call: each filter left empty
            ' widens the query, and structure_only and count_only are each encoded through
            ' convertCountOnly.
            Dim pnames() = New String() {"sConnectToken", "belmemex_agent_group_id", "org_agent_site", "agent_uuid", "rstat_type_code", "structure_only", "count_only"}
            ' rstat_type_code defaults to "1" in the signature, so callers that omit it send "1"
            ' rather than an empty filter.
            Dim pvals() = New String() {_connectToken.GetSqlAuthenticationConnectionString(), belmemex_agent_group_id, org_agent_site, agent_uuid, _
                                       rstat_type_code, convertCountOnly(structure_only), convertCountOnly(count_only)}
            Dim dsSD As New data.DataSet
            dsSD = getList("getAgentList", pnames, pvals, row_count)
            ' Decryption is skipped for count-only replies and when the first table has no rows,
            ' so only real agent rows are processed.
            If Not count_only Then
                If dsSD.Tables(0).Rows.Count > 0 Then
                    ' The "password" and then "data_value" columns both go through
                    ' decryptDataColumn with an empty third argument.
                    decryptDataColumn(dsSD, "password", "")
                    decryptDataColumn(dsSD, "data_value", "")
                End If
            End If
            Return dsSD
        End Function

        ''' <summary>
        ''' Lists agent account settings through getList. When omitted, rstat_type_code goes as "1",
        ''' and ag_role_db_site and ag_role_db_id go as the literal defaults in the signature. The
        ''' other filters go as empty strings.
        ''' </summary>
        Public Function getAgentAccountSettingsList(Optional ByVal agent_uuid As String = "",
                            Optional ByVal rstat_type_code As String = "1",
                            Optional ByVal ag_role_db_site As String = "000003F0066FD34F",
                            Optional ByVal ag_role_db_id As String = "0",
                                Optional ByVal ag_role_type_code As String = "",
                            Optional ByVal agent_creation_orig_list As String = "",
                                Optional ByVal count_only As Boolean = False,
                                Optional ByRef row_count As String = "") As DataSet

            ' The names list places rstat_type_code after the role fields, and the values below
            ' follow that same order.
            Dim pnames() = New String() {"sConnectToken", "agent_uuid", "ag_role_db_site", "ag_role_db_id", "ag_role_type_code", "rstat_type_code", "agent_creation_orig_list", "count_only"}
            Dim pvals() = New String() {_connectToken.GetSqlAuthenticationConnectionString(), agent_uuid, ag_role_db_site, ag_role_db_id, ag_role_type_code, _
                                       rstat_type_code, agent_creation_orig_list, convertCountOnly(count_only)}
            Dim dsSD As New data.DataSet
            dsSD = getList("getAgentAccountSettingsList", pnames, pvals, row_count)
            Return dsSD
        End Function

#Region "AgentOnSite"
        ''' <summary>
        ''' Lists agents assigned to sites through processGetObjectRequest. Failures are logged and
        ''' do not propagate.
        ''' </summary>
        Public Function getAgentOnSiteList(Optional ByVal site_code As String = "",
                                           Optional ByVal agent_org_site As String = "",
                                           Optional ByVal agent_uuid As String = "",
                                           Optional ByVal structure_only As Boolean = False,
                                           Optional ByVal count_only As Boolean = False,
                                           Optional ByRef row_count As String = "") As DataSet

            Dim dsx As New DataSet

            Dim pnames() = {"sConnectToken", "site_code", "org_agent_site", "agent_uuid", "structure_only", "count_only"}
            ' The value slot paired with "org_agent_site" is the literal "", whatever
            ' agent_org_site holds.
            Dim pvals() = {_connectToken.GetSqlAuthenticationConnectionString(), site_code, "", agent_uuid, _
                           convertCountOnly(structure_only), convertCountOnly(count_only)}

            Try
                ' Unlike most list calls here, this one goes through processGetObjectRequest
                ' rather than getList.
                dsx = processGetObjectRequest("getAgentOnSiteList", pnames, pvals, row_count, Nothing, "")
            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 4372")
            End Try

            ' After a logged failure dsx is still the empty DataSet created above, so callers get
            ' an object with no tables rather than Nothing.
            Return dsx

        End Function

        ''' <summary>
        ''' Passing True as the fourth positional argument sets structure_only, so this returns
        ''' getAgentOnSiteList's structure-only reply to use as a template.
        ''' </summary>
        Public Function getAgentOnSiteTemplate() As DataSet
            Return getAgentOnSiteList("", "", "", True)
        End Function

        ''' <summary>
        ''' Inserts the agent-on-site rows through insertIntoDB for the selected site and reports
        ''' the outcome as a Boolean.
        ''' </summary>
        Public Function createAgentOnSite(ByRef aent_on_site_dataset As DataSet, ByVal selected_site As String) As Boolean
            Dim return_value As Boolean = False
            ' The local name refers to the same DataSet object the caller passed, not a copy.
            Dim dataset_request_doc As DataSet = aent_on_site_dataset
            Try
                ' Whatever insertIntoDB returns becomes the result. The remaining literal
                ' arguments are fixed for every call from here.
                return_value = insertIntoDB("createAgentOnSite", dataset_request_doc, Nothing, "", "", True, 1, selected_site)
            Catch ex As Exception
                ' Any exception is turned into False, so callers cannot tell a thrown failure from
                ' a False returned by insertIntoDB.
                return_value = False
            End Try

            Return return_value
        End Function

#End Region ' AgentOnSite

#Region "AgentOnGroup"

        ''' <summary>
        ''' Lists agent-group assignments through getList, then decrypts the "rights" column.
        ''' Failures are logged and an empty DataSet is returned.
        ''' </summary>
        Public Function getAgentOnGroupList(Optional ByVal site_code As String = "",
                                            Optional ByVal org_agent_site As String = "",
                                            Optional ByVal agent_uuid As String = "",
                                            Optional ByVal group_id As String = "",
                                           Optional ByVal structure_only As Boolean = False,
                                           Optional ByVal count_only As Boolean = False,
                                           Optional ByRef row_count As String = "") As DataSet

            Dim dsx As New DataSet

            ' No "org_agent_site" name is sent, and group_id travels under the name
            ' "agent_group_id".
            Dim pnames() = {"sConnectToken", "site_code", "agent_uuid", "agent_group_id", "structure_only", "count_only"}
            Dim pvals() = {_connectToken.GetSqlAuthenticationConnectionString(), site_code, agent_uuid, group_id,
                           convertCountOnly(structure_only), convertCountOnly(count_only)}
            Try
                dsx = getList("getAgentOnGroupList", pnames, pvals, row_count)
                ' Decryption runs only when isValidDataset accepts the reply. The "rights" column
                ' is passed with GetThreadDeskID() as the third argument, unlike the empty string
                ' used in getAgentList.
                If isValidDataset(dsx) Then
                    decryptDataColumn(dsx, "rights", GetThreadDeskID())
                End If

            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 4495")
            End Try

            Return dsx
        End Function


        ''' <summary>
        ''' Same as getAgentOnGroupList, but it goes through processGetObjectRequest and adds the
        ''' include_group_table flag, encoded through convertCountOnly.
        ''' </summary>
        Public Function getProcessAgentOnGroupList(Optional ByVal site_code As String = "",
                                            Optional ByVal org_agent_site As String = "",
                                            Optional ByVal agent_uuid As String = "",
                                            Optional ByVal group_id As String = "",
                                            Optional ByVal include_group_table As Boolean = False,
                                           Optional ByVal structure_only As Boolean = False,
                                           Optional ByVal count_only As Boolean = False,
                                           Optional ByRef row_count As String = "") As DataSet

            Dim dsx As New DataSet

            ' The seven names pair with the seven values below, with include_group_table placed
            ' before structure_only.
            Dim pnames() = {"sConnectToken", "site_code", "agent_uuid", "agent_group_id", "include_group_table", "structure_only", "count_only"}
            Dim pvals() = {_connectToken.GetSqlAuthenticationConnectionString(), site_code, agent_uuid, group_id,
                           convertCountOnly(include_group_table), convertCountOnly(structure_only), convertCountOnly(count_only)}

            Try
                ' Logging uses "Error pdo 4441", so logged failures can be told apart from the
                ' other group list call.
                dsx = processGetObjectRequest("getProcessAgentOnGroupList", pnames, pvals, row_count, Nothing, "")
                If isValidDataset(dsx) Then
                    decryptDataColumn(dsx, "rights", GetThreadDeskID())
                End If

            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 4441")
            End Try

            Return dsx
        End Function
        ''' <summary>
        ''' Builds an empty agent-group template from getAgentOnGroupList's structure-only reply. A
        ''' failure is logged and leaves an empty DataSet.
        ''' </summary>
        Public Function getAgentOnGroupTemplate() As DataSet

            Dim dsSD As New DataSet

            Try

                ' The fifth positional argument is structure_only, so True requests only the table
                ' layout.
                dsSD = getAgentOnGroupList("", "", "", "", True)
                ' This assumes the reply has at least one table. If Tables(0) does not exist, the
                ' resulting exception is caught and logged below.
                If dsSD.Tables(0).Columns.Contains("rights") Then
                    dsSD.Tables(0).Columns.Remove("rights")
                    ' The re-added "rights" column has the default String type, holds no values
                    ' and sits last in the column order, replacing whatever getAgentOnGroupList
                    ' produced for it.
                    dsSD.Tables(0).Columns.Add("rights")
                End If
            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 4514")
            End Try

            Return dsSD

        End Function

#End Region

#Region "Agent Group Roles "

        ''' <summary>
        ''' Lists agents not in the given group through getList.
        ''' </summary>
        Public Function getAgentNotInGroup(Optional ByVal belmemex_agent_group_id As String = "",
                            Optional ByVal count_only As Boolean = False,
                            Optional ByRef row_count As String = "") As DataSet

            Dim dsSD As New DataSet

            Dim pnames() = New String() {"sConnectToken", "belmemex_agent_group_id", "count_only"}
            Dim pvals() = New String() {_connectToken.GetSqlAuthenticationConnectionString(), belmemex_agent_group_id, convertCountOnly(count_only)}


            ' Any exception is discarded without logging, leaving the empty DataSet created above
            ' as the result.
            Try
                dsSD = getList("getAgentNotInGroup", pnames, pvals, row_count)

            Catch e As Exception

            End Try

            Return dsSD
        End Function

#End Region ' Agent Group Roles

#Region "Agent Roles "

        ''' <summary>
        ''' Lists roles for one agent through getList, always sending structure_only as "0" from
        ''' CStr(0).
        ''' </summary>
        Public Function getAgentRoleList(ByVal org_agent_site As String,
                                        ByVal agent_uuid As String,
                                        Optional ByVal count_only As Boolean = False,
                                        Optional ByRef row_count As String = "") As DataSet

            Dim dsSD As New DataSet

            Dim pnames() = New String() {"sConnectToken", "org_agent_site", "agent_uuid", "structure_only", "count_only"}
            ' The value slot paired with "org_agent_site" is the literal "", so only agent_uuid
            ' narrows the query.
            Dim pvals() = New String() {_connectToken.GetSqlAuthenticationConnectionString(), "", agent_uuid, CStr(0), _
                                                       convertCountOnly(count_only)}

            Try
                dsSD = getList("getAgentRoleList", pnames, pvals, row_count)
            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 4559")
            End Try

            Return dsSD
        End Function

        ''' <summary>
        ''' Calls the same "getAgentRoleList" interface with no agent filters, so the reply is not
        ''' narrowed to one agent.
        ''' </summary>
        Public Function getFullAgentRoleList(
                                        Optional ByVal count_only As Boolean = False,
                                        Optional ByRef row_count As String = "") As DataSet

            Dim dsSD As New DataSet

            ' structure_only is sent as "0" from CStr(0), and count_only comes from
            ' convertCountOnly.
            Dim pnames() = New String() {"sConnectToken", "structure_only", "count_only"}
            Dim pvals() = New String() {_connectToken.GetSqlAuthenticationConnectionString(), CStr(0),
                                                       convertCountOnly(count_only)}

            Try
                dsSD = getList("getAgentRoleList", pnames, pvals, row_count)
            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 4578")
            End Try

            Return dsSD
        End Function

        ''' <summary>
        ''' Lists the roles of one agent group through getList. Failures are logged under "Error pdo
        ''' 4598" and return the empty DataSet.
        ''' </summary>
        Public Function getAgentGroupRoleList(ByVal group_id As String,
                                        Optional ByVal count_only As Boolean = False,
                                        Optional ByRef row_count As String = "") As DataSet

            Dim dsSD As New DataSet

            Dim pnames() = New String() {"sConnectToken", "group_id", "count_only"}
            Dim pvals() = New String() {_connectToken.GetSqlAuthenticationConnectionString(), group_id, convertCountOnly(count_only)}

            Try
                dsSD = getList("getAgentGroupRoleList", pnames, pvals, row_count)
            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 4598")
            End Try

            Return dsSD
        End Function

        ''' <summary>
        ''' Reads the agent role template through its own "getAgentRoleTemplate" interface.
        ''' </summary>
        Public Function getAgentRoleTemplate() As DataSet

            Dim dsx As New DataSet

            Dim pnames() = New String() {"sConnectToken", "structure_only", "count_only"}
            ' The literal "1" and "0" from CStr(1) and CStr(0) are sent directly rather than
            ' through convertCountOnly, so structure_only is on and count_only is off.
            Dim pvals() = New String() {_connectToken.GetSqlAuthenticationConnectionString(), CStr(1), CStr(0)}

            Try
                ' The "" given for row_count becomes a temporary, so no count reaches the caller.
                ' A failure leaves dsx as the empty DataSet created above.
                dsx = getList("getAgentRoleTemplate", pnames, pvals, "")
            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 4616")
            End Try

            Return dsx
        End Function

#End Region ' Agent Roles


#End Region

#End Region

    End Class ' PDL



End Namespace ' belmemex.pdl
