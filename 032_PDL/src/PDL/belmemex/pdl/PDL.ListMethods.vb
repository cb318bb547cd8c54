' List and count queries for this partial class, each sending a named back-end method and its
' parameters and returning a DataSet. Nearly every method fills a names array and a values array
' in matching order, with the connection string from _connectToken first. It then hands them to
' getList, or in one case to processGetObjectRequest. convertCountOnly turns Boolean flags into
' the string values the request carries. The methods differ on failure: some rethrow, some report
' through Debug.DisplayError and return Nothing, and getAssetClassList quietly returns Nothing.
' getAssetLastTestDateByHealthLevel builds its own XML request, can attach a table of assets, and
' sends it over SOAP or directly depending on the connection token.
Imports System.Xml
Imports belmemex.util
Imports belmemex.util.General
Imports belmemex.util.MultiLang

Namespace PDL.belmemex.pdl
Partial Public Class PDL
   Implements ICloneable

#Region " LIST methods "
    Public Function getMlocExceptionList(Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Try

            ' args and vals are positional pairs: the name at index i labels the value at index i,
            ' so both arrays must grow together and keep the same order when a parameter is added.
            Dim args As String() = {"sConnectToken", "count_only"}
            ' The connection string travels as an ordinary request value under sConnectToken,
            ' which the back end uses to establish its connection before reading the remaining
            ' parameters.
            Dim vals As String() = {_connectToken.GetSqlAuthenticationConnectionString, convertCountOnly(count_only)}

            Return getList("getMlocExceptionList", args, vals, "")
        Catch ex As Exception
            ' Errors reach the caller unchanged in type, but Throw ex restarts the exception's
            ' stack trace at this line.
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Leaving belmemex_tech_class_id at its default sends an empty string for that parameter
    ''' rather than omitting it.
    ''' </summary>
    Public Function getMlocOverRangeList(Optional belmemex_tech_class_id As String = "", Optional count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Try

            Dim args As String() = {"sConnectToken", "belmemex_tech_class_id", "count_only"}
            Dim vals As String() = {_connectToken.GetSqlAuthenticationConnectionString, belmemex_tech_class_id, convertCountOnly(count_only)}

            Return getList("getMlocOverRangeList", args, vals, "")
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Function getMlocTextList(Optional count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Try

            Dim args As String() = {"sConnectToken", "count_only"}
            Dim vals As String() = {_connectToken.GetSqlAuthenticationConnectionString, convertCountOnly(count_only)}

            Return getList("getMlocTextList", args, vals, "")
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Function getModelList(Optional model_db_site As String = "",
                                 Optional model_db_id As String = "",
                                 Optional model_id As String = "",
                                 Optional as_db_site As String = "",
                                 Optional as_db_id As String = "",
                                 Optional as_type_code As String = "",
                                 Optional mf_db_site As String = "",
                                 Optional mf_db_id As String = "",
                                 Optional manuf_code As String = "",
                                 Optional user_tag_ident As String = "",
                                 Optional lc_model_number As String = "",
                                 Optional lc_revision_number As String = "",
                                 Optional lc_manu_id As String = "",
                                 Optional count_only As Boolean = False,
                                 Optional ByRef row_count As String = "") As DataSet
        Try
            ' Fifteen names here match the fifteen values below one for one; any filter the caller
            ' leaves out is still sent, as an empty string.
            Dim args() As String = {"sConnectToken", "model_db_site", "model_db_id", "model_id", "as_db_site", "as_db_id", "as_type_code", "mf_db_site", "mf_db_id", "manuf_code", "user_tag_ident", "lc_model_number", "lc_revision_number", "lc_manu_id", "count_only"}
            Dim vals() As String = {_connectToken.GetSqlAuthenticationConnectionString, model_db_site, model_db_id, model_id, as_db_site, as_db_id, as_type_code, mf_db_site, mf_db_id, manuf_code, user_tag_ident, lc_model_number, lc_revision_number, lc_manu_id, convertCountOnly(count_only)}

            Return getList("getModelList", args, vals, "")
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Function getBelmeMexModelSummaryList(ByVal model_db_site As String, ByVal model_db_id As String, ByVal model_id As String) As DataSet
        Try
            Dim args() As String = {"sConnectToken", "model_db_site", "model_db_id", "model_id", "count_only"}
            ' count_only is written directly as "0" instead of going through convertCountOnly, so
            ' this summary always asks for the rows themselves and never a count.
            Dim vals() As String = {_connectToken.GetSqlAuthenticationConnectionString, model_db_site, model_db_id, model_id, "0"}

            Return getList("getBelmeMexModelSummaryList", args, vals, "")

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Function getModelListByAsType(Optional as_type_code As String = "", Optional count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Try
            Dim args() As String = {"sConnectToken", "as_type_code", "count_only"}
            Dim vals() As String = {_connectToken.GetSqlAuthenticationConnectionString, as_type_code, convertCountOnly(count_only)}

            ' Calls the same back-end method as getModelList, but sends only as_type_code and
            ' count_only besides the connection string, so the back end receives far fewer named
            ' parameters.
            Return getList("getModelList", args, vals, "")
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Function getBelmeMexAgent(ByVal agent_uuid As String, Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Dim args As String() = {"sConnectToken", "agent_uuid", "count_only"}
        Dim vals As String() = {Me._connectToken.GetSqlAuthenticationConnectionString, agent_uuid, convertCountOnly(count_only)}
        Try

            ' row_count is passed on to getList here, unlike the methods above, which pass an
            ' empty string.
            Dim ds As DataSet = getList("getBelmeMexAgent", args, vals, row_count)


            ' Decryption runs only when the DataSet is valid and its first table has at least one
            ' row, so an empty result is returned untouched.
            If isValidDataset(ds) Then
                If ds.Tables(0).Rows.Count > 0 Then
                    decryptDataColumn(ds, "password")
                    decryptDataColumn(ds, "data_value")
                    ' AcceptChanges resets the row states that the decrypted values may have set
                    ' to Modified, so the DataSet reads as unchanged to anyone inspecting RowState
                    ' or calling GetChanges.
                    ds.AcceptChanges()
                End If
            End If

            Return ds
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Function getBelmeMexAgentList(Optional agent_uuid As String = "", Optional ByVal active_only As Boolean = True,
                                     Optional ByVal decypt_results As Boolean = False, Optional ByVal structure_only As Boolean = False,
                                     Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Try

            Dim args As String() = {"sConnectToken", "agent_uuid", "rstat_type_code", "structure_only", "count_only"}
            ' active_only is sent under the name rstat_type_code, and structure_only and
            ' count_only also go through convertCountOnly, so all three flags use the same string
            ' encoding.
            Dim vals As String() = {Me._connectToken.GetSqlAuthenticationConnectionString, agent_uuid, convertCountOnly(active_only), convertCountOnly(structure_only), convertCountOnly(count_only)}

            Dim ds As DataSet = getList("getBelmeMexAgentList", args, vals, row_count)


            ' By default the password and data_value columns come back exactly as stored, and they
            ' are decrypted only when the caller asks.
            If decypt_results Then
                'decypt the password
                decryptDataColumn(ds, "password")
                decryptDataColumn(ds, "data_value")
            End If

            Return ds
        Catch ex As Exception
            ' Failures are shown through Debug.DisplayError and turned into a Nothing result, so
            ' callers must test for Nothing instead of catching an exception.
            Debug.DisplayError(ex, "Error pdo 5446")
            Return Nothing
        End Try
    End Function
    Public Function getBelmeMexAgentListMinimalInfo(Optional agent_uuid_list As String = "",
                                     Optional agent_id_list As String = "",
                                     Optional ByVal active_only As Boolean = True,
                                      Optional ByVal structure_only As Boolean = False,
                                     Optional ByVal count_only As Boolean = False,
                                     Optional ByRef row_count As String = "") As DataSet
        Try

            Dim args As String() = {"sConnectToken", "agent_uuid_list", "agent_id_list", "rstat_type_code", "structure_only", "count_only"}
            Dim vals As String() = {Me._connectToken.GetSqlAuthenticationConnectionString, agent_uuid_list, agent_id_list, convertCountOnly(active_only), convertCountOnly(structure_only), convertCountOnly(count_only)}

            ' This query goes through processGetObjectRequest rather than getList, and the row
            ' count is worked out below from the returned tables.
            Dim output = processGetObjectRequest("getBelmeMexAgentListMinimalInfo", args, vals, row_count)

            ' With count_only the back end's answer is a single value, read from the first cell of
            ' the first row; otherwise row_count is the number of rows returned, so 12 rows give
            ' "12". A missing table throws and ends up in the Catch, which returns Nothing.
            If count_only Then
                row_count = output.Tables(0).Rows(0).Item(0)
            Else
                row_count = output.Tables(0).Rows.Count
            End If
            Return output

        Catch ex As Exception
            Debug.DisplayError(ex, "Error pdo 5600")
            Return Nothing
        End Try
    End Function
    Public Function getBelmeMexAgentListByAgentType(ByVal agent_role_type_code As String, Optional ByVal active_only As Boolean = True, Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Try

            ' The role type goes under ag_role_type_code to the same back-end method that
            ' getBelmeMexAgentList calls.
            Dim args As String() = {"sConnectToken", "ag_role_type_code", "rstat_type_code", "count_only"}
            ' Unlike getBelmeMexAgentList, no agent_uuid or structure_only value is sent, so the
            ' back end filters only by role type and active status.
            Dim vals As String() = {Me._connectToken.GetSqlAuthenticationConnectionString, agent_role_type_code, convertCountOnly(active_only), convertCountOnly(count_only)}

            Return getList("getBelmeMexAgentList", args, vals, row_count)
        Catch ex As Exception
            Debug.DisplayError(ex, "Error pdo 5446")
            Return Nothing
        End Try
    End Function
    Public Function getBelmeMexAgentListByGroupType(ByVal belmemex_agent_group_id As String, Optional ByVal belmemex_agent_uuid As String = "",
                                                Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Try
            ' Delegates to getBelmeMexAgentList with the uuid, active_only left at its default of
            ' True, no decryption and full structure. count_only and row_count pass straight
            ' through.
            Return getBelmeMexAgentList(belmemex_agent_uuid, decypt_results:=False, structure_only:=False, count_only:=count_only, row_count:=row_count)

        Catch ex As Exception
            Debug.DisplayError(ex, "Error pdo 5461")
            Return Nothing
        End Try
    End Function
    Public Function getBelmeMexAgentNotInGroup(ByVal belmemex_agent_group_id As String, Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        ' Starting ds as Nothing means a failure in getList leaves Nothing as the return value
        ' after the error is displayed.
        Dim ds As DataSet = Nothing

        Dim args As String() = {"sConnectToken", "belmemex_agent_group_id", "count_only"}

        Dim vals As String() = {Me._connectToken.GetSqlAuthenticationConnectionString, belmemex_agent_group_id, convertCountOnly(count_only)}

        Try

            ds = getList("getBelmeMexAgentNotInGroup", args, vals, row_count)

        Catch ex As Exception
            Debug.DisplayError(ex, "Error pdo 5480")
        End Try

        Return ds
    End Function
    Public Function getBelmeMexAssetSummaryList(ByVal asset_org_site As String, ByVal asset_UUID As String) As DataSet
        Try
            Dim args() As String = {"sConnectToken", "asset_org_site", "UUID", "count_only"}
            ' Only asset_UUID, sent under the name UUID, filters this request: the value for
            ' asset_org_site is an empty string whatever the caller passes, and count_only is
            ' fixed at "0".
            Dim vals() As String = {_connectToken.GetSqlAuthenticationConnectionString, "", asset_UUID, "0"}

            Return getList("getBelmeMexAssetSummaryList", args, vals, "")

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Function getAssetClassList(Optional count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        ' Any exception from getList is caught and ignored below, so the caller receives Nothing
        ' with no error reported.
        Dim ds As DataSet = Nothing

        Dim args As String() = {"sConnectToken", "count_only"}

        Dim vals As String() = {_connectToken.GetSqlAuthenticationConnectionString, convertCountOnly(count_only)}

        Try

            ds = getList("getAssetClassList", args, vals, row_count)

        Catch ex As Exception

        End Try

        Return ds
    End Function
    Public Function getAssetCount(ByVal asset_org_site As String, ByVal asset_UUID As String) As Integer
        Dim aString As String = ""
        ' The count comes back through aString. Integer.Parse then throws a FormatException if
        ' aString does not hold a whole number, for example if it is still empty.
        getAssetsList("", asset_UUID, True, aString)
        Return Integer.Parse(aString)
    End Function
    Public Function getAssetCountByClass(ByVal site_code As String, Optional ByVal belmemex_as_class_id As String = "", Optional ByVal eam_linked_assets As Boolean = False) As DataSet

        '        <!-- EstablishConnection parameters -->
        'sConnectToken,
        '<!-- request parameters -->
        'segment_site, belmemex_as_class_id
        Dim args() As String = {"sConnectToken", "segment_site", "belmemex_as_class_id", "eam_linked_assets"}
        ' eam_linked_assets is encoded with convertCountOnly, the same conversion used for
        ' count_only flags.
        Dim vals() As String = {Me._connectToken.GetSqlAuthenticationConnectionString, site_code, belmemex_as_class_id, convertCountOnly(eam_linked_assets)}
        Try

            Return getList("getAssetCountByClass", args, vals, "")

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function getAssetNotTestedCount(ByVal site_code As String, Optional ByVal eam_linked_assets As Boolean = False) As DataSet

        Dim args() As String = {"sConnectToken", "segment_site", "eam_linked_assets"}
        ' getAssetNotTested below sends this identical parameter set, and only the back-end method
        ' name differs.
        Dim vals() As String = {Me._connectToken.GetSqlAuthenticationConnectionString, site_code, convertCountOnly(eam_linked_assets)}

        Try

            Return getList("getAssetNotTestedCount", args, vals, "")

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Function getAssetNotTested(ByVal site_code As String, Optional ByVal eam_linked_assets As Boolean = False) As DataSet

        'replaces getAssetCountNotTested()
        Dim args() As String = {"sConnectToken", "segment_site", "eam_linked_assets"}
        Dim vals() As String = {Me._connectToken.GetSqlAuthenticationConnectionString, site_code, convertCountOnly(eam_linked_assets)}

        Try

            ' The same three parameters as getAssetNotTestedCount are sent, but this back-end
            ' method returns the asset rows rather than a count.
            Return getList("getAssetNotTested", args, vals, "")

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Function getAssetWithUnsavedNetworkTests(ByVal site_code As String) As DataSet
        'lc_test_status = "0" is unsaved network tests
        Dim args() As String = {"sConnectToken", "segment_site", "lc_test_status"}
        ' The test status is fixed, so callers cannot ask for any other status through this
        ' method.
        Dim vals() As String = {Me._connectToken.GetSqlAuthenticationConnectionString, site_code, "0"}

        Try

            Return getList("getAssetWithUnsavedNetworkTests", args, vals, "")

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Function getAssetCountByHealthLevel(ByVal segment_site As String, Optional ByVal lc_health_level_id As String = "", Optional ByVal eam_linked_assets As Boolean = False) As DataSet

        '        <!-- EstablishConnection parameters -->
        'sConnectToken,
        '<!-- request parameters -->
        'segment_site, lc_health_level_id
        Dim args() As String = {"sConnectToken", "segment_site", "lc_health_level_id", "eam_linked_assets"}
        Dim vals() As String = {Me._connectToken.GetSqlAuthenticationConnectionString, segment_site, lc_health_level_id, convertCountOnly(eam_linked_assets)}
        Try

            Return getList("getAssetCountByHealthLevel", args, vals, "")

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function getSeverityRank(Optional ByVal belmemex_only As Boolean = True) As DataSet

        '        <!-- EstablishConnection parameters -->
        'sConnectToken,
        '<!-- request parameters -->
        'belmemex_only
        Dim args() As String = {"sConnectToken", "belmemex_only"}
        ' belmemex_only defaults to True, so the ranking is narrowed unless the caller passes
        ' False.
        Dim vals() As String = {Me._connectToken.GetSqlAuthenticationConnectionString, convertCountOnly(belmemex_only)}
        Try

            Return getList("getSeverityRank", args, vals, "")

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Function getAssetLastTestDateByHealthLevel(ByVal is_multiple_assets As Boolean, Optional ByVal asset_org_site As String = "-1", Optional ByRef asset_list_dataset As DataSet = Nothing, Optional ByVal lc_health_level_id As String = "", Optional ByVal lc_test_status As String = "", Optional eam_linked_assets As Boolean = False) As DataSet


        ' DS_data is sent as the request's data node. It stays an empty DataSet on the
        ' single-asset path and holds the caller's asset rows on the multiple-asset path.
        Dim DS_data As New DataSet 'holds multiple datasets
        Dim ds_result As New DataSet
        Dim method_name As String = "getAssetLastTestDateByHealthLevel"
        Dim lc_site As String = asset_org_site
        Dim ds_list As New ArrayList
        Dim dr_list() As DataRow
        Dim dr_rowset As New ArrayList
        Dim select_condition As String = ""

        'build argument list and values
        Dim argAList As New ArrayList(New String() {"sConnectToken", "lc_health_level_id", "IsAssetList", "lc_test_status", "eam_linked_assets"})
        ' ArrayLists are used instead of arrays so segment_site can be appended on the
        ' single-asset path; both lists must get their entries in the same order.
        Dim argVList As New ArrayList(New String() {_connectToken.GetSqlAuthenticationConnectionString, lc_health_level_id, convertCountOnly(is_multiple_assets), lc_test_status, convertCountOnly(eam_linked_assets)})

        'process asset list 
        If is_multiple_assets Then


            ' A multiple-asset request with no valid asset list returns Nothing without contacting
            ' the back end.
            If Not isValidDataset(asset_list_dataset) Then
                'no data, do not process any further
                Return Nothing
            Else
                ' The default "-1" stands for every site, so the whole first table is copied; any
                ' other value copies only the rows whose asset_org_site matches.
                If asset_org_site = "-1" Then
                    'process all of the assets
                    DS_data = copyTableToNewDataset(asset_list_dataset.Tables(0), asset_list_dataset.DataSetName)
                Else
                    'process only the assets at the specified site
                    DS_data = copySelectionToNewDataset(asset_list_dataset.Tables(0), "asset_org_site = '" & asset_org_site & "'", asset_list_dataset.DataSetName)
                    ' The same filter text is kept for the Select below. With "-1" it stays empty,
                    ' and DataTable.Select with an empty filter returns all rows.
                    select_condition = "asset_org_site = '" & asset_org_site & "'"
                End If
                Dim l_set As Integer = 0
                dr_list = asset_list_dataset.Tables(0).Select(select_condition)

                ' Rows are grouped in batches of at most 50. For 120 rows, i takes 0, 50 and 100,
                ' l_set is 50, 50 and 20, and three batch DataSets are added to ds_list.
                For i As Integer = 0 To dr_list.Length - 1 Step 50


                    l_set = dr_list.Length - i
                    If l_set > 50 Then l_set = 50

                    For j As Integer = 0 To l_set - 1
                        dr_rowset.Add(dr_list(j + i))
                    Next
                    ' dr_rowset always holds at least one row here, because i is less than
                    ' dr_list.Length, so dr_rowset(0) supplies the element type for the typed
                    ' array.
                    ds_list.Add(datasetFromRowset(dr_rowset.ToArray(dr_rowset(0).GetType), asset_list_dataset.Tables(0).TableName))
                    ' The batch buffer is emptied so the next group of 50 starts fresh.
                    dr_rowset.Clear()
                Next

            End If
        Else
            ' On the single-asset path the site is added as segment_site only when a real site is
            ' given, so "-1" sends no site filter.
            ds_list.Add(DS_data)
            If asset_org_site <> "-1" Then
                argAList.Add("segment_site")
                argVList.Add(asset_org_site)
            End If

        End If


        ' Both ArrayLists are converted to String arrays for buildInterfaceReqXML under the
        ' belmemex_interface name. DS_data's XML is then attached as a data node beneath the
        ' method's _req element.
        Dim xReq As XmlDocument = buildInterfaceReqXML("belmemex_interface", method_name, argAList.ToArray(GetType(String)), argVList.ToArray(GetType(String)))
        buildNode(xReq, method_name & "_req", "data", DS_data.GetXml)

        Try
            Dim sXML As String

            ' isWebServices picks the route: a SOAP call that carries the connection string, or a
            ' direct call on _PDS. Either way the reply is read as its InnerXml string.
            If _connectToken.isWebServices Then
                'call the web service interface of pdl (pdl.asmx.vb)
                sXML = _ISOAP.runSoapInterface(method_name, xReq, , _connectToken.GetSqlAuthenticationConnectionString).InnerXml
            Else
                sXML = _PDS.getAssetLastTestDateByHealthLevel(xReq).InnerXml
            End If

            ' Both checks run on the raw reply before any DataSet is built from it.
            checkForWebServicesReturnValues(sXML)

            checkReturnStatus(sXML)
            ' The parsed reply is merged into ds_result, which starts empty, so the returned
            ' tables come entirely from this one call.
            ds_result.Merge(buildReturnDataset(sXML))

        Catch ex As Exception
            Throw ex
        End Try

        ' The merged result passes through translateDataset before it is returned.
        Return translateDataset(ds_result)


    End Function
    Public Function getAssetTestedCountByHealthLevel(ByVal site_code As String, Optional ByVal lc_health_level_id As String = "") As DataSet

        '        <!-- EstablishConnection parameters -->
        'sConnectToken,
        '<!-- request parameters -->
        'segment_site, lc_health_level_id
        Dim args() As String = {"sConnectToken", "segment_site", "lc_health_level_id"}

        ' Unlike getAssetCountByHealthLevel, no eam_linked_assets value is sent, so this request
        ' carries only the site and the health level.
        Dim vals() As String = {Me._connectToken.GetSqlAuthenticationConnectionString, site_code, lc_health_level_id}
        Try

            Return getList("getAssetTestedCountByHealthLevel", args, vals, "")

        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

End Class
End Namespace
