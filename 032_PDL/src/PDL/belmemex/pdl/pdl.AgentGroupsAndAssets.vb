' Wraps named data-layer requests for agent roles, agent groups, group rights and assets, and
' returns their results as DataSets or success flags. Each request is built as two parallel string
' arrays, parameter names and values, and the first pair is always the connection string from
' _connectToken; the arrays then go to getList, processGetObjectRequest, insertIntoDB,
' removeFromDB or updateDB. Group-list reads decrypt the "rights" column before returning.
' getAssetsListByWatchList splits the input into batches, sends each batch as XML over SOAP or
' through _PDS, and merges the replies. The agent and rights methods log errors and return Nothing
' or False, most asset methods rethrow, and a few return Nothing silently.
Imports System.Collections.Generic
Imports System.Linq

Imports belmemex.util
Imports System.Xml
Imports PDL.belmemex.db.DS_PDL1


Namespace PDL.belmemex.pdl
    Partial Public Class PDL
        Implements ICloneable

#Region "agent role"
        'get agent role dataset
        Public Function getAgentRoleTypeList(Optional ag_role_db_site As String = "", Optional ag_role_db_id As String = "",
                               Optional ByVal structure_only As Boolean = False,
                                Optional ByVal count_only As Boolean = False,
                                Optional ByRef row_count As String = "") As DataSet

            Dim data_set As DataSet = Nothing
            ' Names and values pair by position, so my_cols and my_vals must keep the same length
            ' and order; the request reads parameter N from both arrays.
            Dim my_cols() As String = New String() {"sConnectToken", "ag_role_db_site", "ag_role_db_id", "structure_only", "count_only"}
            ' The arrays hold only strings, so Boolean flags pass through convertCountOnly before
            ' they are sent.
            Dim my_vals() As String = New String() {_connectToken.GetSqlAuthenticationConnectionString, ag_role_db_site, ag_role_db_id, convertCountOnly(structure_only), convertCountOnly(count_only)}
            Try
                ' row_count is passed by reference, so the count that getList reports reaches the
                ' caller. On an exception the error is logged and Nothing is returned.
                data_set = getList("getAgentRoleTypeList", my_cols, my_vals, row_count, Nothing, "")
            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 4638")
            End Try
            Return data_set
        End Function

        'create agent role
        Public Function createAgentRole(ByRef agent_role_dataset As DataSet, selected_site As String) As Boolean
            Dim success As Boolean = False       'initialize

            Dim dsdb = agent_role_dataset

            Try

                ' The whole dataset is handed to insertIntoDB together with selected_site. The
                ' result is False whenever an exception is raised, even if the insert started.
                success = insertIntoDB("createAgentRole", dsdb, Nothing, "", "", True, 1, selected_site)

            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 4657")
                success = False
            End Try
            Return success
        End Function

        'remove agent role 
        Public Function removeAgentRole(ByRef agent_role_dataset As DataSet) As Boolean
            Dim success As Boolean = False       'initialize
            Try
                ' Any exception from removeFromDB is logged and reported as False, so callers see
                ' one failure signal.
                success = removeFromDB("removeAgentRole", agent_role_dataset)
            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 4674")
                success = False
            End Try
            Return success
        End Function
#End Region

#Region "Agent Group"

        ''' <summary>
        ''' rstat_type_code defaults to "1" and is sent as text, so a caller that leaves it out
        ''' always filters on that code.
        ''' </summary>
        Public Function getAgentListByGroupType(ByVal belmemex_agent_group_type_id As String,
                                           Optional ByVal rstat_type_code As String = "1",
                                           Optional ByVal count_only As Boolean = False,
                                           Optional ByRef row_count As String = "") As DataSet


            Dim data_set As DataSet = Nothing
            Dim my_cols() As String = New String() {"sConnectToken", "belmemex_agent_group_type_id", "rstat_type_code", "count_only"}
            Dim my_vals() As String = New String() {_connectToken.GetSqlAuthenticationConnectionString, belmemex_agent_group_type_id, rstat_type_code, convertCountOnly(count_only)}
            Try
                data_set = getList("getAgentListByGroupType", my_cols, my_vals, row_count, Nothing, "")
            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 4696")
            End Try
            Return data_set
        End Function

        'get the list of agent group type
        Public Function getAgentGroupTypeList(Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet

            Dim data_set As DataSet = Nothing
            Dim my_cols() As String = New String() {"sConnectToken", "count_only"}
            Dim my_vals() As String = New String() {_connectToken.GetSqlAuthenticationConnectionString, convertCountOnly(count_only)}
            Try
                data_set = getList("getAgentGroupTypeList", my_cols, my_vals, row_count, Nothing, "")
            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 4715")
            End Try
            Return data_set
        End Function

        ''' <summary>
        ''' The template methods call this with structure_only set to True to get the column layout
        ''' without rows.
        ''' </summary>
        Public Function getAgentGroupList(Optional ByVal agent_group_id As String = "",
                                        Optional ByVal belmemex_agent_group_type_id As String = "",
                                        Optional ByVal structure_only As Boolean = False,
                                        Optional ByVal count_only As Boolean = False,
                                        Optional ByRef row_count As String = "") As DataSet

            Dim data_set As DataSet = Nothing
            Dim my_cols() As String = New String() {"sConnectToken", "agent_group_id", "belmemex_agent_group_type_id", "structure_only", "count_only"}
            Dim my_vals() As String = New String() {_connectToken.GetSqlAuthenticationConnectionString, agent_group_id, belmemex_agent_group_type_id, convertCountOnly(structure_only), convertCountOnly(count_only)}
            Try
                data_set = getList("getAgentGroupList", my_cols, my_vals, row_count, Nothing, "")
                'decrypt column, because credentials is encripted.
                If General.isValidDataset(data_set) Then
                    ' The "rights" column is decrypted in place only when isValidDataset accepts
                    ' the result, so callers receive plain rights values. An invalid or empty
                    ' result is returned untouched.
                    decryptDataColumn(data_set, "rights", "")
                End If
            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 4766")
            End Try
            Return data_set
        End Function

        Public Function getAgentGroupListByList(ByVal agent_group_id_list As String,
                                           Optional ByVal get_agent_rights As Boolean = False,
                                           Optional ByVal structure_only As Boolean = False,
                                           Optional ByVal count_only As Boolean = False,
                                           Optional ByRef row_count As String = "") As DataSet

            Dim data_set As DataSet = Nothing
            ' The flag is kept as an Integer, 1 or 0, and is converted implicitly to a string when
            ' it is stored in my_vals.
            Dim temp_get_agent_rights As Integer = 0
            If get_agent_rights Then
                temp_get_agent_rights = 1
            End If
            Dim my_cols() As String = New String() {"sConnectToken", "agent_group_id_list", "get_agent_rights", "structure_only", "count_only"}
            Dim my_vals() As String = New String() {_connectToken.GetSqlAuthenticationConnectionString, agent_group_id_list, temp_get_agent_rights, convertCountOnly(structure_only), convertCountOnly(count_only)}
            Try

                ' This call uses processGetObjectRequest instead of getList, but the arguments are
                ' passed the same way.
                data_set = processGetObjectRequest("getAgentGroupListByList", my_cols, my_vals, row_count, Nothing, "")
                'decrypt column, because credentials is encripted.
                If General.isValidDataset(data_set) Then
                    decryptDataColumn(data_set, "rights", "")
                End If

            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 4500")
                ' A message box appears in addition to the log entry, and the method then returns
                ' Nothing.
                MsgBox("An error occurred while trying to gather agent group information.")
            End Try
            Return data_set
        End Function

        Function getAgentGroupTemplate() As DataSet

            Dim retDS As DataSet = Nothing

            Try
                ' getAgentGroupList already catches its own errors, so a failure here shows up as
                ' a Nothing return rather than an exception.
                retDS = getAgentGroupList("", "", True, False, "")

            Catch ex As Exception

            End Try

            Return retDS

        End Function

        'get group list by agent
        Public Function getAgentGroupListByAgent(ByVal org_agent_site As String, ByVal agent_uuid As String,
                                        Optional ByVal count_only As Boolean = False,
                                        Optional ByRef row_count As String = "") As DataSet

            Dim data_set As DataSet = Nothing
            Dim my_cols() As String = New String() {"sConnectToken", "org_agent_site", "agent_uuid", "count_only"}
            ' An empty string is sent as org_agent_site whatever the argument holds, so only
            ' agent_uuid and count_only affect the request.
            Dim my_vals() As String = New String() {_connectToken.GetSqlAuthenticationConnectionString, "", agent_uuid, convertCountOnly(count_only)}
            Try
                data_set = getList("getAgentGroupListByAgent", my_cols, my_vals, row_count, Nothing, "")
                'decrypt column, because credentials is encripted.
                If General.isValidDataset(data_set) Then
                    decryptDataColumn(data_set, "rights", "")
                End If
            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 4830")
            End Try
            Return data_set
        End Function

        Public Function getAgentGroupOnSiteList(Optional ByVal site_code As String = "",
                                          Optional ByVal agent_group_id As String = "",
                                          Optional ByVal structure_only As Boolean = False,
                                          Optional ByVal count_only As Boolean = False,
                                          Optional ByRef row_count As String = "") As DataSet

            Dim data_set As DataSet = Nothing
            Dim my_cols() As String = New String() {"sConnectToken", "site_code", "agent_group_id", "structure_only", "count_only"}
            Dim my_vals() As String = New String() {_connectToken.GetSqlAuthenticationConnectionString, site_code, agent_group_id, convertCountOnly(structure_only), convertCountOnly(count_only)}
            Try
                data_set = getList("getAgentGroupOnSiteList", my_cols, my_vals, row_count, Nothing, "")
            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 4852")
            End Try
            Return data_set
        End Function

        Public Function getAgentGroupOnSiteTemplate() As DataSet
            ' Empty filters plus structure_only return just the schema. Any error is already
            ' handled inside getAgentGroupOnSiteList.
            Return getAgentGroupOnSiteList("", "", True, False, "")
        End Function
        'Create Agent Group On Site
        Public Function createAgentGroupOnSite(ByRef agent_group_on_site_dataset As DataSet, selected_site As String) As Boolean
            Dim success As Boolean = False       'initialize
            Dim dsdb = agent_group_on_site_dataset

            Try


                ' This follows the same insert pattern as createAgentRole: the dataset and the
                ' target site go to insertIntoDB, and any exception becomes False.
                success = insertIntoDB("createAgentGroupOnSite", dsdb, Nothing, "", "", True, 1, selected_site)


            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 4877")
                success = False
            End Try
            Return success
        End Function

        Public Function removeAgentGroupOnSite(ByRef agent_group_on_site_dataset As DataSet) As Boolean
            Dim success As Boolean = False       'initialize

            Try
                success = removeFromDB("removeAgentGroupOnSite", agent_group_on_site_dataset)

            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 4894")
                success = False
            End Try
            Return success
        End Function

        Public Function getGroupRightsSetUp() As DataSet
            Dim data_set As DataSet = Nothing
            ' row_count is a local value here. The count filled in by the request is discarded,
            ' and only the dataset is returned.
            Dim row_count As String = ""
            Dim my_cols() As String = New String() {"sConnectToken"}
            Dim my_vals() As String = New String() {_connectToken.GetSqlAuthenticationConnectionString}
            Try
                ' The only parameter is the connection string, so the request is the same on every
                ' call.
                data_set = processGetObjectRequest("getGroupRightsSetUp", my_cols, my_vals, row_count, Nothing, "")

            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 4922")

            End Try
            Return data_set
        End Function

        Public Function getGroupRightsDef() As DataSet
            Dim data_set As DataSet = Nothing
            Dim row_count As String = ""
            Dim my_cols() As String = New String() {"sConnectToken"}
            Dim my_vals() As String = New String() {_connectToken.GetSqlAuthenticationConnectionString}
            Try
                data_set = processGetObjectRequest("getGroupRightsDef", my_cols, my_vals, row_count, Nothing, "")

            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 4941")

            End Try
            Return data_set
        End Function

        'edit group rights def
        Public Function editGroupRightsDef(ByRef rights_dataset As DataSet, selected_site As String) As Boolean

            Try

                ' The return value of updateDB is not checked. True here only means that no
                ' exception was raised.
                updateDB("editGroupRightsDef", rights_dataset, True, True, selected_site, True)
            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 4954")
                Return False
            End Try

            Return True
        End Function
#End Region

#Region "Assets"

        Public Function getAssetsList(Optional ByVal asset_org_site As String = "",
                                Optional ByVal asset_UUID As String = "",
Optional ByVal count_only As Boolean = False,
Optional ByRef row_count As String = "") As DataSet

            ' Asset methods rethrow errors instead of logging them, so callers must handle
            ' exceptions themselves.
            Try

                Dim my_cols() As String = New String() {"sConnectToken", "asset_org_site", "asset_UUID", "count_only"}
                ' An empty string is sent as asset_org_site whatever the argument holds, so only
                ' asset_UUID and count_only vary.
                Dim my_vals() As String = New String() {_connectToken.GetSqlAuthenticationConnectionString, "", asset_UUID, convertCountOnly(count_only)}
                Return getList("getAssetsList", my_cols, my_vals, row_count, Nothing, "")
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Public Function getAssetsListByWatchList(ByVal assets_list_dataset As DataSet,
Optional ByVal count_only As Boolean = False,
Optional ByRef row_count As String = "") As DataSet

            Try
                ' ArrayLists are used here and converted to String arrays with ToArray when each
                ' batch request is built.
                Dim p_cols As New ArrayList(New String() {"sConnectToken"})
                Dim p_vals As New ArrayList(New String() {_connectToken.GetSqlAuthenticationConnectionString})
                Dim retStr As String
                Dim returnXMLDoc As XmlDocument
                Dim req_name As String = "getAssetsListByWatchList"


                Dim total_rec As Integer
                Dim return_ds As New DataSet()
                Dim working_ds As New DataSet()
                Dim ds_asset_list As New DataSet()
                Dim outdataset As New DataSet()

                ' The column removal below works on a copy, so the caller's dataset keeps all its
                ' columns.
                ds_asset_list = assets_list_dataset.Copy()

                'remove all columns except for asset_org_site and asset_UUID
                For ii = ds_asset_list.Tables(0).Columns.Count - 1 To 0 Step -1
                    ' The loop runs from the last column to the first because each removal shifts
                    ' the indices of the later columns. Only asset_org_site and asset_UUID remain,
                    ' and Tables(0) must exist.
                    If ds_asset_list.Tables(0).Columns(ii).ColumnName <> "asset_org_site" And
                        ds_asset_list.Tables(0).Columns(ii).ColumnName <> "asset_UUID" Then
                        ds_asset_list.Tables(0).Columns.Remove(ds_asset_list.Tables(0).Columns(ii).ColumnName)
                    End If
                Next

                ' Clone copies the full schema of the original input without its rows, so each
                ' batch row has every original column but only the two key fields are filled.
                outdataset = assets_list_dataset.Clone

                'start copy data from ds_asset_list to outdataset
                Dim newrow As DataRow
                For i = 0 To ds_asset_list.Tables(0).Rows.Count - 1

                    ' total_rec counts the rows in the current batch, starting at 1 for the first
                    ' row added.
                    total_rec = total_rec + 1
                    'create new rows in outdataset
                    newrow = outdataset.Tables(0).NewRow
                    newrow("asset_org_site") = ds_asset_list.Tables(0).Rows(i)("asset_org_site")
                    newrow("asset_UUID") = ds_asset_list.Tables(0).Rows(i)("asset_UUID").ToString

                    outdataset.Tables(0).Rows.Add(newrow)

                    ' A batch is sent when it reaches _maxQueryReturnFilter rows or when the last
                    ' row is reached. For example, 250 rows with a limit of 100 give batches of
                    ' 100, 100 and 50. If the limit is zero or less, the count never matches it,
                    ' so all rows go out in one batch at the end. An empty input sends nothing and
                    ' returns an empty result.
                    If total_rec = _maxQueryReturnFilter Or i = ds_asset_list.Tables(0).Rows.Count - 1 Then

                        ' A new request document is built for every batch, and its only parameter
                        ' is the connection string.
                        returnXMLDoc = buildInterfaceReqXML("belmemex_interface", req_name, CType(p_cols.ToArray(GetType(String)), String()), CType(p_vals.ToArray(GetType(String)), String()))

                        ' The rows of the current batch are serialized with GetXml and attached as
                        ' a "data" node under the request's "_req" element.
                        buildNode(returnXMLDoc, req_name & "_req", "data", outdataset.GetXml)

                        'loop every _maxQueryReturnFilter elements.
                        'start building the xml, total_rec should equal to _maxQueryReturnFilter or have reach the end of the dataset
                        Try
                            ' The counter is reset before sending, so the next batch starts
                            ' counting from zero even if this send fails and the exception is
                            ' rethrown.
                            total_rec = 0 'reset total_rec to 0

                            ' The same request document goes either through the SOAP interface or
                            ' directly to _PDS. Both paths produce the reply as an XML string.
                            If _connectToken.isWebServices Then
                                retStr = _ISOAP.runSoapInterface("getAssetsListByWatchList", returnXMLDoc, "", _connectToken.GetSqlAuthenticationConnectionString).InnerXml
                            Else
                                returnXMLDoc = _PDS.getAssetsListByWatchList(returnXMLDoc)
                                retStr = returnXMLDoc.InnerXml
                            End If

                            'check return for errors
                            checkForWebServicesReturnValues(retStr)

                            'check that doc return result 0
                            checkReturnStatus(retStr)

                            ' The reply string is checked by the two status calls above before it
                            ' is parsed into a dataset.
                            working_ds = buildReturnDataset(retStr, Nothing)

                            'if dataset is valid then merge datasets
                            If General.isValidDataset(working_ds) Then
                                'merge datasets 
                                return_ds.Merge(working_ds)
                                'clear working_ds for next iteration
                                working_ds.Tables(0).Clear()
                            End If
                            'clear outdataset for next iteration
                            outdataset.Tables(0).Clear()

                        Catch ex As Exception
                            ' Both branches rethrow, so a failed batch stops processing, and the
                            ' rows merged so far are not returned.
                            If _connectToken.isWebServices Then
                                Throw ex
                            Else
                                Throw ex
                            End If
                        End Try
                    End If
                Next

                ' The merged result of all batches goes through MultiLang.TranslateDataset before
                ' it is returned.
                Return MultiLang.TranslateDataset(return_ds)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Passing asset_UUID_Of_existing_asset as "-1", which is also the default, skips the UUID
        ''' lookup. Any other value is overwritten with the first matching asset_UUID, or with ""
        ''' when there is no match.
        ''' </summary>
        Public Function getAssetCountUsingAssetID(ByVal asset_org_site As String, ByVal asset_id As String,
Optional ByRef asset_UUID_Of_existing_asset As String = "-1") As Integer
            Dim count As Integer
            Dim ds_assets As DataSet

            Try

                count = 0

                ds_assets = New DataSet

                Dim my_cols() As String = New String() {"sConnectToken", "asset_org_site", "asset_id"}
                Dim my_vals() As String = New String() {_connectToken.GetSqlAuthenticationConnectionString, asset_org_site, asset_id}

                ' count is passed in the row-count position, so the number that getList reports
                ' there becomes this function's return value.
                ds_assets = getList("getAssetCountUsingAssetID", my_cols, my_vals, count, Nothing, "")
                getAssetCountUsingAssetID = count

                If asset_UUID_Of_existing_asset <> "-1" Then
                    asset_UUID_Of_existing_asset = ""
                    ' The first table of the result is read directly, so a Nothing result raises
                    ' an exception, which is rethrown.
                    If ds_assets.Tables(0).Rows.Count > 0 Then
                        asset_UUID_Of_existing_asset = ds_assets.Tables(0).Rows(0)("asset_UUID").ToString
                    End If
                End If

            Catch ex As Exception
                Throw ex
            End Try


        End Function

        Public Function getSegmentByAsListUsingAssetID(Optional ByVal site_code As String = "",
                        Optional ByVal asset_org_site As String = "",
                        Optional ByRef asset_id As String = "",
                        Optional ByRef row_count As String = "") As DataSet

            Try

                Dim my_cols() As String = New String() {"sConnectToken", "site_code", "asset_org_site", "asset_id"}
                Dim my_vals() As String = New String() {_connectToken.GetSqlAuthenticationConnectionString, site_code, asset_org_site, asset_id}
                ' The request name differs from the method name: this method sends
                ' "getSegmentByAsList". asset_id is passed by reference but is not changed here.
                Return getList("getSegmentByAsList", my_cols, my_vals, row_count, Nothing, "")
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        Public Function getSiteVirtualSegment(ByVal site_code As String,
                        Optional ByRef row_count As String = "") As DataSet

            Try

                Dim my_cols() As String = New String() {"sConnectToken", "site_code", "is_virtual"}
                ' is_virtual is always sent as "1", so this method asks only for the virtual
                ' segments of site_code.
                Dim my_vals() As String = New String() {_connectToken.GetSqlAuthenticationConnectionString, site_code, "1"}
                Return getList("getSegment", my_cols, my_vals, row_count, Nothing, "")
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        Public Function getAssetsListWithLocation(ByVal asset_org_site As String,
                            Optional ByVal asset_UUID As String = "",
Optional ByVal count_only As Boolean = False,
Optional ByRef row_count As String = ""
                            ) As DataSet

            Try

                Dim my_cols() As String = New String() {"sConnectToken", "asset_org_site", "asset_UUID", "count_only"}
                ' asset_org_site is a required parameter, but an empty string is sent in its
                ' place.
                Dim my_vals() As String = New String() {_connectToken.GetSqlAuthenticationConnectionString, "", asset_UUID, convertCountOnly(count_only)}
                Return getList("getAssetsListWithLocation", my_cols, my_vals, row_count, Nothing, "")
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        Public Function getAssetListByUserAAID(ByVal user_g_aa_id As String,
Optional ByVal lc_aa_local_as As String = "",
Optional ByVal count_only As Boolean = False,
Optional ByRef row_count As String = "") As DataSet
            Dim my_cols() As String = New String() {"sConnectToken", "user_g_aa_id", "lc_aa_local_as", "count_only"}
            Dim my_vals() As String = New String() {_connectToken.GetSqlAuthenticationConnectionString,
            user_g_aa_id, lc_aa_local_as, convertCountOnly(count_only)}

            Dim data_set As DataSet = Nothing

            Try

                ' Errors are swallowed without logging, so a failed request and a missing result
                ' both return Nothing.
                data_set = getList("getAssetListByUserAAID", my_cols, my_vals, row_count, Nothing, "")

            Catch ex As Exception

            End Try

            Return data_set

        End Function

        Public Function getAssetListByUserAssetID(ByVal user_asset_id As String,
Optional ByVal site_id As String = "",
Optional ByVal count_only As Boolean = False,
Optional ByRef row_count As String = "") As DataSet
            ' The argument names map to different request names: user_asset_id is sent as
            ' lc_user_as_tag and site_id as segment_site.
            Dim my_cols() As String = New String() {"sConnectToken", "lc_user_as_tag", "segment_site", "count_only"}
            Dim my_vals() As String = New String() {_connectToken.GetSqlAuthenticationConnectionString,
            user_asset_id, site_id, convertCountOnly(count_only)}

            Dim data_set As DataSet = Nothing

            Try

                ' As with the AAID lookup, any exception leaves data_set as Nothing with no log
                ' entry.
                data_set = getList("getAssetListByUserAssetID", my_cols, my_vals, row_count, Nothing, "")

            Catch ex As Exception

            End Try

            Return data_set

        End Function


        Public Function getAssetListByAssetName(ByVal asset_name As String,
                                                Optional ByVal site_id As String = "",
                                                Optional ByVal count_only As Boolean = False,
                                                Optional ByRef row_count As String = "") As DataSet
            ' asset_name is sent under the parameter name user_tag_ident.
            Dim my_cols() As String = New String() {"sConnectToken", "user_tag_ident", "site_id", "count_only"}
            Dim my_vals() As String = New String() {_connectToken.GetSqlAuthenticationConnectionString,
            asset_name, site_id, convertCountOnly(count_only)}

            Dim data_set As DataSet = Nothing

            Try

                data_set = getList("getAssetListByAssetName", my_cols, my_vals, row_count, Nothing, "")

            Catch ex As Exception

            End Try

            Return data_set

        End Function

        Public Function getAssetsOnSegmentList(ByVal segment_site As String,
                            Optional ByVal segment_uuid As String = "",
                            Optional ByVal asset_UUID As String = "",
Optional ByVal count_only As Boolean = False,
Optional ByRef row_count As String = "") As DataSet

            Try

                Dim my_cols() As String = New String() {"sConnectToken", "segment_site", "segment_uuid", "asset_UUID", "count_only"}
                Dim my_vals() As String = New String() {_connectToken.GetSqlAuthenticationConnectionString, segment_site, segment_uuid, asset_UUID, convertCountOnly(count_only)}
                ' All three filters and the count flag are passed through as given, unlike the
                ' asset methods that blank the site.
                Return getList("getAssetsOnSegmentList", my_cols, my_vals, row_count, Nothing, "")
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        'get latest tests by asset list
        Public Function getLatestTestsByAssetList(ByVal asset_org_site As String, ByVal asset_UUID As String,
                                                      Optional ByVal maximum_gmt_event As String = "",
Optional ByVal count_only As Boolean = False,
Optional ByRef row_count As String = "") As DataSet

            Try

                Dim my_cols() As String = New String() {"sConnectToken", "asset_org_site", "asset_UUID", "maximum_gmt_event", "count_only"}
                ' The site is sent as an empty string, and maximum_gmt_event is passed as text
                ' exactly as the caller supplies it, with no date parsing.
                Dim my_vals() As String = New String() {_connectToken.GetSqlAuthenticationConnectionString, "", asset_UUID, maximum_gmt_event, convertCountOnly(count_only)}
                Return getList("getLatestTestsByAssetList", my_cols, my_vals, row_count, Nothing, "")
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Public Function getManufList(Optional ByVal mf_db_site As String = "",
                            Optional ByVal mf_db_id As String = "",
                            Optional ByVal mf_duns_code As String = "",
                            Optional ByVal count_only As Boolean = False,
                            Optional ByRef row_count As String = ""
                            ) As DataSet

            Try

                Dim my_cols() As String = New String() {"sConnectToken", "mf_db_site", "mf_db_id", "mf_duns_code", "count_only"}
                Dim my_vals() As String = New String() {_connectToken.GetSqlAuthenticationConnectionString, mf_db_site, mf_db_id, mf_duns_code, convertCountOnly(count_only)}
                ' The three manufacturer filters go through unchanged, and any exception is
                ' rethrown to the caller.
                Return getList("getManufList", my_cols, my_vals, row_count, Nothing, "")
            Catch ex As Exception
                Throw ex
            End Try

        End Function
#End Region

    End Class
End Namespace
