' Builds DataSets of lookup lists, summaries, segment data and test-event data by running named
' queries against SQL Server, and edits the N-by-3 string parameter arrays passed between these
' methods. getListFromDBUsingLookupXML is the central path: it maps an interface name to a query
' object and method through a lookup XML file and calls that method by reflection, and the thin
' public wrappers reach their queries through it. The other methods share one pattern: open a
' connection from the connection string, fetch each query's definition by name from
' level_2_qry_xml, and have one of the shared query-object fields (_clsDBAsset, _clsDBSegment,
' _clsDBTest and so on) fill a DataSet and return a row count. They then merge the partial
' DataSets, name the result, and close the connection in a Finally block.
Imports System.Xml
Imports BELMEMEX_DatabaseType = belmemex.util.General.SQLDataAccessTypes
Imports System.Reflection
Imports System.Data.SqlClient
Imports System.IO
Imports belmemex.util

Namespace PDL
Partial Public Class clsPDSProcess
    '========================================================================================================
    'PDM PDL Specific Functions go here
    '======================================
    '=======================================================================================================
    'START GET SITE NAMES
    '=========================================================================================================

    Private Function removeParams(ByVal incoming_params(,) As String, ByVal param_to_remove As String) As String(,)
        ' Parameter arrays hold one row per parameter and three columns, so the row count is
        ' Length / 3 throughout.
        Dim outgoing_params(,) As String
        Try
            ' When the name is absent, no copy is made.
            If doesParamExist(incoming_params, param_to_remove) Then
                ' The new array has one row fewer: for 4 incoming rows Length is 12, so the upper
                ' bound is 12 / 3 - 2 = 2, giving rows 0 to 2.
                ReDim outgoing_params(incoming_params.Length / 3 - 2, 2)
                Dim j As Integer = 0
                ' j only advances for kept rows, so the kept rows are packed from index 0 in their
                ' original order.
                For i As Integer = 0 To incoming_params.Length / 3 - 1
                    ' The match is an exact String comparison on column 0. If the name fills more
                    ' than one row, the copy runs past the smaller array, the exception is caught
                    ' and Nothing is returned.
                    If incoming_params(i, 0) <> param_to_remove Then
                        outgoing_params(j, 0) = incoming_params(i, 0)
                        outgoing_params(j, 1) = incoming_params(i, 1)
                        outgoing_params(j, 2) = incoming_params(i, 2)
                        j = j + 1
                    End If
                Next
                Return outgoing_params
            Else
                ' The caller gets back the same array instance it passed in, not a copy.
                Return incoming_params
            End If
        Catch ex As Exception
            ' The exception is not rethrown, so any failure reaches the caller only as a Nothing
            ' result.
            ex.Source = "clsPDSProcess.removeParams"
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Only the first row of param_to_add is used, and it is appended only when its name is not
    ''' already present.
    ''' </summary>
    Private Function addParams(ByVal incoming_params(,) As String, ByVal param_to_add(,) As String) As String(,)
        Dim outgoing_params(,) As String
        Try
            'add to end of existing list of parameters
            If doesParamExist(incoming_params, param_to_add(0, 0)) = False Then
                ' The new array has one extra row: 2 incoming rows (Length 6) give an upper bound
                ' of 6 / 3 = 2, so the copied rows fill 0 and 1 and the added row lands at index
                ' 2.
                ReDim outgoing_params(incoming_params.Length / 3, 2)
                Dim j As Integer = 0
                For i As Integer = 0 To incoming_params.Length / 3 - 1
                    outgoing_params(j, 0) = incoming_params(i, 0)
                    outgoing_params(j, 1) = incoming_params(i, 1)
                    outgoing_params(j, 2) = incoming_params(i, 2)
                    j = j + 1
                Next
                ' After the loop j equals the incoming row count, which is the index of the extra
                ' row.
                outgoing_params(j, 0) = param_to_add(0, 0)
                outgoing_params(j, 1) = param_to_add(0, 1)
                outgoing_params(j, 2) = param_to_add(0, 2)
                Return outgoing_params
            Else
                ' A name that is already present leaves its value unchanged, and the original
                ' array instance is returned.
                Return incoming_params
            End If
        Catch ex As Exception
            ex.Source = "clsPDSProcess.removeParams"
            Return Nothing
        End Try
    End Function

    Public Function getBelmeMexAssetParentsList(connection_string As String, incoming_params(,) As String, ByVal level_2_qry_xml As System.Xml.XmlDocument, ByRef row_count As String) As DataSet
        ' The parameter names handed to changeParams to build the request for this list.
        Dim old_params As String() = {"asset_org_site", "asset_UUID_list", "count_only"}
        Dim req_params As String(,) = changeParams(incoming_params, old_params)
        ' Dispatch goes through the lookup XML under this wrapper's own name, so a matching list
        ' entry there decides which query runs.
        getBelmeMexAssetParentsList = getListFromDBUsingLookupXML("getBelmeMexAssetParentsList", connection_string, req_params, level_2_qry_xml, row_count)
        ' AcceptChanges marks every row as unchanged, so the caller sees a DataSet with no pending
        ' edits.
        getBelmeMexAssetParentsList.AcceptChanges()
    End Function

    Public Function getBelmeMexSegmentParentsList(connection_string As String, incoming_params(,) As String, ByVal level_2_qry_xml As System.Xml.XmlDocument, ByRef row_count As String) As DataSet
        Dim old_params As String() = {"segment_site", "segment_uuid", "count_only"}
        Dim req_params As String(,) = changeParams(incoming_params, old_params)
        getBelmeMexSegmentParentsList = getListFromDBUsingLookupXML("getBelmeMexSegmentParentsList", connection_string, req_params, level_2_qry_xml, row_count)
        getBelmeMexSegmentParentsList.AcceptChanges()
    End Function

    Public Function getSegmentCount(connection_string As String, incoming_params(,) As String, ByVal level_2_qry_xml As System.Xml.XmlDocument, ByRef row_count As String) As DataSet
        ' The caller's parameters go through unchanged, with no changeParams step.
        getSegmentCount = getListFromDBUsingLookupXML("getSegmentCount", connection_string, incoming_params, level_2_qry_xml, row_count)
        getSegmentCount.AcceptChanges()
    End Function

    Public Function getSegmentTemplate(connection_string As String, incoming_params(,) As String, ByVal level_2_qry_xml As System.Xml.XmlDocument, ByRef row_count As String) As DataSet
        Dim dsTmpAll As DataSet = New DataSet()
        Dim dsTmp As DataSet = New DataSet()
        Dim conn As SqlConnection
        Dim qry_info(,) As Object = Nothing
        ' A one-row parameter array, name "structure_only" with both value columns "1", used for
        ' the configuration and children queries instead of the caller's parameters.
        Dim struc_params(0, 2) As String

        struc_params(0, 0) = "structure_only"
        struc_params(0, 1) = "1"
        struc_params(0, 2) = "1"

        ' Each step fills dsTmp, merges it into dsTmpAll and clears it. Clear removes rows but
        ' keeps the tables, so dsTmp carries the earlier schemas into the next query. The return
        ' value of getQueryInfoFromXML is not checked here.
        Try
            conn = General.initializeConnection(connection_string)
            General.getQueryInfoFromXML("q_belmemex_sg_tmp", level_2_qry_xml, qry_info)
            _clsDBSegment.q_belmemex_sg_tmp(conn, incoming_params, qry_info, dsTmp)
            dsTmpAll.Merge(dsTmp)
            dsTmp.Clear()
            ' This step has its own empty Catch: a failure in the configuration query is ignored
            ' and the remaining queries still run.
            Try
                General.getQueryInfoFromXML("q_belmemex_sg_rt_configs_tmp", level_2_qry_xml, qry_info)
                _clsDBSegment.q_belmemex_sg_rt_configs_tmp(conn, struc_params, qry_info, dsTmp)
                dsTmpAll.Merge(dsTmp)
                dsTmp.Clear()
            Catch
            End Try

            ' Uses struc_params, not incoming_params.
            General.getQueryInfoFromXML("query_sg_children", level_2_qry_xml, qry_info)
            _clsDBSegment.query_sg_children(conn, struc_params, qry_info, dsTmp)
            dsTmpAll.Merge(dsTmp)
            dsTmp.Clear()


            ' This query and the next one use the caller's parameters again.
            General.getQueryInfoFromXML("q_belmemex_sg_on_site_tmp", level_2_qry_xml, qry_info)
            _clsDBSegment.q_belmemex_sg_on_site_tmp(conn, incoming_params, qry_info, dsTmp)
            dsTmpAll.Merge(dsTmp)
            dsTmp.Clear()


            General.getQueryInfoFromXML("q_belmemex_drive_on_sg_tmp", level_2_qry_xml, qry_info)
            _clsDBSegment.q_belmemex_drive_on_sg_tmp(conn, incoming_params, qry_info, dsTmp)
            dsTmpAll.Merge(dsTmp)
            dsTmp.Clear()

        Catch ex As Exception
            Throw ex
        Finally
            ' conn is tested because initializeConnection may have thrown before it was assigned.
            ' row_count is never set by this method.
            If conn IsNot Nothing Then conn.Close()
            conn = Nothing
        End Try
        Return dsTmpAll
    End Function

    Public Function getSegment(connection_string As String, incoming_params(,) As String, ByVal level_2_qry_xml As System.Xml.XmlDocument, ByRef row_count As String) As DataSet
        Dim dsTmpAll As DataSet = New DataSet()
        Dim dsTmp As DataSet = New DataSet()
        Dim conn As SqlConnection
        Dim qry_info(,) As Object = Nothing

        Try
            conn = General.initializeConnection(connection_string)
            ' The segment query runs first, then the drive-on-segment query on the same
            ' connection. Both results merge into one DataSet.
            General.getQueryInfoFromXML("query_sg", level_2_qry_xml, qry_info)
            _clsDBSegment.query_sg(conn, incoming_params, qry_info, dsTmp)
            dsTmpAll.Merge(dsTmp)
            dsTmp.Clear()
            General.getQueryInfoFromXML("q_drive_on_segment", level_2_qry_xml, qry_info)
            _clsDBSegment.q_drive_on_segment(conn, incoming_params, qry_info, dsTmp)
            dsTmpAll.Merge(dsTmp)
            dsTmp.Clear()
        Catch ex As Exception
            Throw ex
        Finally
            If conn IsNot Nothing Then conn.Close()
            conn = Nothing
        End Try
        Return dsTmpAll
    End Function

    '=====================================================================================================
    'END GET SEGMENT NAMES
    '======================================================================================================
    '======================================================================================================
    'START GET  LISTS
    '=====================================================================================================
    Public Function getListFromDBUsingLookupXML(ByVal interface_name As String, ByVal connection_string As String, ByVal incoming_params(,) As String, _
                                    ByVal level_2_qry_xml As System.Xml.XmlDocument, ByRef row_count As String) As DataSet
        Try
            Dim lookup_xml As New XmlDocument
            ' The lookup file is read from the Req folder under _assemblyLocation on every call,
            ' so edits to it take effect without a restart.
            lookup_xml.Load(System.IO.Path.Combine(_assemblyLocation, "Req", "clsPDSProcess_getListFromDBLookup.XML"))

            Dim lookupElement As XmlElement
            Dim methodname As String = ""
            Dim classname As String = ""
            Dim datasetName As String = ""

            ' The first "list" element whose interface_name matches case-insensitively wins. If
            ' none matches, classname stays empty and the method is looked up on this class
            ' instead.
            For Each lookupElement In lookup_xml.GetElementsByTagName("list")
                If lookupElement.Attributes("interface_name").Value.ToLower = interface_name.ToLower Then
                    classname = lookupElement.Attributes("class").Value
                    methodname = lookupElement.Attributes("method").Value
                    datasetName = lookupElement.Attributes("datasetname").Value
                    Exit For
                End If
            Next

            'Call Method
            Dim call_class As System.Type = Nothing
            Dim call_class_cls As Object = Nothing
            ' Maps the class name from the lookup file to one of the query-object fields held by
            ' this class. A class name outside these cases leaves call_class as Nothing, so the
            ' GetMethod call below throws.
            Select Case classname
                Case ""
                    call_class = Me.[GetType]
                    ' With no class named, the interface name itself is the method name, so
                    ' wrappers and private methods of this class can be reached by name.
                    methodname = interface_name
                Case "clsDBAssetQrys"
                    call_class = _clsDBAsset.GetType
                    call_class_cls = _clsDBAsset
                Case "clsDBGlobals"
                    call_class = _clsDBGlobals.GetType
                    call_class_cls = _clsDBGlobals
                Case "clsDBModelQrys"
                    call_class = _clsDBModel.GetType
                    call_class_cls = _clsDBModel
                Case "clsDBSegmentQrys"
                    call_class = _clsDBSegment.GetType
                    call_class_cls = _clsDBSegment
                Case "clsDBSiteQrys"
                    call_class = _clsDBSite.GetType
                    call_class_cls = _clsDBSite
                Case "clsDBTestQrys"
                    call_class = _clsDBTest.GetType
                    call_class_cls = _clsDBTest
                Case "clsDBAgentQrys"
                    call_class = _clsDBAgent.GetType
                    call_class_cls = _clsDBAgent
                Case "clsDBMsgQrys"
                    call_class = _clsDBMsgs.GetType
                    call_class_cls = _clsDBMsgs
                Case "clsDBScheduleQrys"
                    call_class = _clsDBSchedule.GetType
                    call_class_cls = _clsDBSchedule
                Case "clsDBReportQrys"
                    call_class = _clsDBReportQrys.GetType
                    call_class_cls = _clsDBReportQrys
                Case "clsDBImportCatchUpProcess"
                    call_class = _clsDBImportCatchUpProcess.GetType
                    call_class_cls = _clsDBImportCatchUpProcess
                Case "clsDBEACQrys"
                    call_class = _clsDBEACQrys.GetType
                    call_class_cls = _clsDBEACQrys
                Case "clsDBFaultzoneQrys"
                    call_class = _clsDBFaultzoneQrys.GetType
                    call_class_cls = _clsDBFaultzoneQrys
                Case "clsDBTimeSeriesQrys"
                    call_class = _clsDBTimeSeriesQrys.GetType
                    call_class_cls = _clsDBTimeSeriesQrys
                Case "clsDBMobileQrys"
                    call_class = _clsDBMobileQrys.GetType
                    call_class_cls = _clsDBMobileQrys
            End Select

            ' The binding flags let the name match regardless of case and reach private, static
            ' and inherited methods as well as public ones.
            Dim methodinfo As MethodInfo = call_class.GetMethod(methodname, BindingFlags.IgnoreCase Or BindingFlags.Instance Or _
                                                                            BindingFlags.Static Or BindingFlags.Public Or _
                                                                            BindingFlags.NonPublic Or BindingFlags.FlattenHierarchy)
            If classname.Length = 0 Then
                ' Methods on this class must take exactly connection string, parameter array,
                ' query XML and row count, in that order.
                Dim params() As Object = {connection_string, incoming_params, level_2_qry_xml, row_count}
                getListFromDBUsingLookupXML = methodinfo.Invoke(Me, params)
                'get row count as the total number of rows retrieved
                If methodinfo.Name = "getTestEventsByAssetList" Then
                    ' For this one method, when the value in the tenth parameter row equals 1, the
                    ' first cell of the first table becomes row_count. Fewer than ten parameter
                    ' rows make this index throw.
                    If incoming_params(9, 1) = 1 Then
                        If getListFromDBUsingLookupXML.Tables(0).Rows.Count > 0 Then
                            row_count = getListFromDBUsingLookupXML.Tables(0).Rows(0).Item(0)
                        End If
                    End If
                End If
            Else
                'new procedure
                Dim callDataset As New DataSet
                Dim conn As New SqlConnection
                Dim callQuery(,) As Object = Nothing
                ' Query-object methods take the connection, parameters and query info first and
                ' the DataSet to fill last.
                Try
                    conn = General.initializeConnection(connection_string)
                    ' When no query definition is found under the method name, the method is not
                    ' called and an empty DataSet with the lookup's dataset name is returned.
                    If General.getQueryInfoFromXML(methodname, level_2_qry_xml, callQuery) Then
                        Dim methodParameters As ParameterInfo() = methodinfo.GetParameters()
                        ' The array is sized to the target method's parameter count. For a
                        ' five-parameter method, slots 0 to 2 and 4 are filled and slot 3 stays
                        ' Nothing.
                        Dim params(methodParameters.Length - 1) As Object
                        params(0) = conn
                        params(1) = incoming_params
                        params(2) = callQuery
                        params(params.Length - 1) = callDataset
                        ' The invoked method's return value is taken as the row count. Exceptions
                        ' from the method arrive wrapped by reflection's Invoke.
                        row_count = methodinfo.Invoke(call_class_cls, params)
                    End If
                    callDataset.DataSetName = datasetName
                    ' The function result keeps its own reference, so clearing callDataset in
                    ' Finally does not empty what the caller receives.
                    getListFromDBUsingLookupXML = callDataset
                Catch ex As Exception
                    ' Source is set to the resolved method name so the rethrown error names the
                    ' query that failed.
                    ex.Source = methodname
                    Throw ex
                Finally
                    conn.Close()
                    conn = Nothing
                    callDataset = Nothing
                End Try

            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Private Function getAAGlobalTempByAssetList(ByVal connection_string As String, ByVal incoming_params(,) As String, ByVal level_2_qry_xml As System.Xml.XmlDocument, ByRef row_count As String) As DataSet
        Dim returnVal As New DataSet
        Dim conn As New SqlConnection

        Dim qry_info(,) As Object = Nothing

        Try
            conn = General.initializeConnection(connection_string)

            If General.getQueryInfoFromXML("q_belmemex_aa_global_tmp_by_asset", level_2_qry_xml, qry_info) Then
            End If
            ' The returned DataSet is named after the query. Clearing returnVal in Finally does
            ' not affect the value already returned.
            returnVal.DataSetName = "q_belmemex_aa_global_tmp_by_asset"
            Return returnVal
        Catch ex As Exception
            ex.Source = "q_belmemex_aa_global_tmp_by_asset"
            Throw ex
        Finally
            conn.Close()
            conn = Nothing
            returnVal = Nothing
        End Try
    End Function

    ''' <summary>
    ''' The Integer result is the string row count converted, so it takes whatever count the
    ''' logon-agent query returns.
    ''' </summary>
    Public Function getBelmeMexLogonAgent(ByVal connection_string As String, _
                          ByVal incoming_params(,) As String, _
                          ByVal level_2_qry_xml As System.Xml.XmlDocument, _
                          ByRef row_count As String) As Integer
        Dim ds As New DataSet
        Dim conn As New SqlConnection
        Dim qry_info(,) As Object = Nothing

        Try
            conn = General.initializeConnection(connection_string)
            If General.getQueryInfoFromXML("q_belmemex_logon_agent", level_2_qry_xml, qry_info) Then
                ' The query's return value is the result. The DataSet it fills is discarded.
                row_count = _clsDBAgent.q_belmemex_logon_agent(conn, incoming_params, qry_info, ds)
            End If
            ' When the query definition is missing, row_count keeps the value the caller passed in
            ' and that value is converted.
            Return row_count
        Catch ex As Exception
            ex.Source = "q_belmemex_logon_agent"
            Throw ex
        Finally
            conn.Close()
            conn = Nothing
            ds = Nothing
        End Try
    End Function


    '====================================================================================================
    'END GET LISTS
    '====================================================================================================
    '==============================================================================================
    'BEGIN GET SUMMARY DATA
    '===============================================================================================
    Private Function getBelmeMexAssetSummaryList(ByVal connection_string As String, _
                              ByVal incoming_params(,) As String, _
                              ByVal level_2_qry_xml As System.Xml.XmlDocument, _
                              ByRef row_count As String) As DataSet
        Dim ds_num_sum As New DataSet
        Dim ds_chr_sum As New DataSet
        Dim ds_asset_summary As New DataSet

        Dim conn As New SqlConnection
        Dim qry_info(,) As Object = Nothing

        Try
            conn = General.initializeConnection(connection_string)
            ' The numeric summary query runs first and the character query second. When both run,
            ' row_count ends up as the character query's count.
            If General.getQueryInfoFromXML("q_belmemex_as_sum_num", level_2_qry_xml, qry_info) Then
                row_count = _clsDBAsset.q_belmemex_as_sum_num(conn, incoming_params, qry_info, ds_num_sum)
            End If

            If General.getQueryInfoFromXML("q_belmemex_as_sum_chr", level_2_qry_xml, qry_info) Then
                row_count = _clsDBAsset.q_belmemex_as_sum_chr(conn, incoming_params, qry_info, ds_chr_sum)
            End If

            ds_asset_summary.DataSetName = "Asset Summary"
            ' Character rows are merged before numeric rows. Both land in the DataSet named "Asset
            ' Summary".
            ds_asset_summary.Merge(ds_chr_sum)
            ds_asset_summary.Merge(ds_num_sum)

            'Transform
            Dim ds_def As DataSet = General.getTransformDefinitionDataset("getBelmeMexAssetSummaryList", transformDefLocation())
            'Transform
            ds_asset_summary = General.transformUsingDataDefinition(ds_asset_summary, ds_def)
            ' The result is the DataSet produced by the transform, built from the definition
            ' stored under this method's name.
            Return ds_asset_summary
        Catch ex As Exception
            ex.Source = "getBelmeMexAssetSummaryList"
            Throw ex
        Finally
            conn.Close()
            conn = Nothing
        End Try
    End Function

    Private Function getBelmeMexModelSummaryList(ByVal connection_string As String, _
                            ByVal incoming_params(,) As String, _
                            ByVal level_2_qry_xml As System.Xml.XmlDocument, _
                            ByRef row_count As String) As DataSet
        Dim ds_num_sum As New DataSet
        Dim ds_chr_sum As New DataSet
        Dim ds_model_summary As New DataSet

        Dim conn As New SqlConnection
        Dim qry_info(,) As Object = Nothing

        Try
            conn = General.initializeConnection(connection_string)

            ' These writes change the caller's array too, since arrays are passed by reference
            ' even ByVal. The array must hold at least three rows.
            incoming_params(0, 2) = 200
            incoming_params(2, 2) = 200

            ' The numeric and character queries both see the values just written. row_count ends
            ' as the character query's count when that query runs.
            If General.getQueryInfoFromXML("q_belmemex_mod_sum_num", level_2_qry_xml, qry_info) Then
                row_count = _clsDBModel.q_belmemex_mod_sum_num(conn, incoming_params, qry_info, ds_num_sum)
            End If

            If General.getQueryInfoFromXML("q_belmemex_mod_sum_chr", level_2_qry_xml, qry_info) Then
                row_count = _clsDBModel.q_belmemex_mod_sum_chr(conn, incoming_params, qry_info, ds_chr_sum)
            End If

            ds_model_summary.DataSetName = "Model Summary"
            ds_model_summary.Merge(ds_chr_sum)
            ds_model_summary.Merge(ds_num_sum)
            ' The transform definition is read from TransformDef.xml in the Req folder under
            ' assemblyLocation, keyed by this method's name.
            Dim ds_def As DataSet = General.getTransformDefinitionDataset("getBelmeMexModelSummaryList", Path.Combine(assemblyLocation, "Req", "TransformDef.xml"))
            'Transform
            ds_model_summary = General.transformUsingDataDefinition(ds_model_summary, ds_def)

            Return ds_model_summary
        Catch ex As Exception
            ex.Source = "getBelmeMexModelSummaryList"
            Throw ex
        Finally
            conn.Close()
            conn = Nothing
        End Try
    End Function

    Private Function getBelmeMexSegmentSummaryList(ByVal connection_string As String, _
                            ByVal incoming_params(,) As String, _
                            ByVal level_2_qry_xml As System.Xml.XmlDocument, _
                            ByRef row_count As String) As DataSet
        Dim ds_num_sum As New DataSet
        Dim ds_chr_sum As New DataSet
        Dim ds_segment_summary As New DataSet

        Dim conn As New SqlConnection
        Dim qry_info(,) As Object = Nothing

        Try
            conn = General.initializeConnection(connection_string)

            ' This runs the same two asset summary queries as getBelmeMexAssetSummaryList. Only the
            ' dataset name and the transform definition key differ.
            If General.getQueryInfoFromXML("q_belmemex_as_sum_num", level_2_qry_xml, qry_info) Then
                row_count = _clsDBAsset.q_belmemex_as_sum_num(conn, incoming_params, qry_info, ds_num_sum)
            End If

            If General.getQueryInfoFromXML("q_belmemex_as_sum_chr", level_2_qry_xml, qry_info) Then
                row_count = _clsDBAsset.q_belmemex_as_sum_chr(conn, incoming_params, qry_info, ds_chr_sum)
            End If

            ' Only this name and the transform key set the result apart from the asset summary.
            ds_segment_summary.DataSetName = "Segment Summary"
            ds_segment_summary.Merge(ds_chr_sum)
            ds_segment_summary.Merge(ds_num_sum)

            'Transform
            Dim ds_def As DataSet = General.getTransformDefinitionDataset("getBelmeMexSegmentSummaryList", transformDefLocation())
            'Transform
            ds_segment_summary = General.transformUsingDataDefinition(ds_segment_summary, ds_def)

            ' Returns the transformed DataSet, not the merged one.
            Return ds_segment_summary
        Catch ex As Exception
            ex.Source = "getBelmeMexSegmentSummaryList"
            Throw ex
        Finally
            conn.Close()
            conn = Nothing
        End Try
    End Function
    '=====================================================================================================
    'END GET SUMMARY DATA
    '=====================================================================================================
    '=============================================================================================================
    'BEGIN QUERY DATA
    '================================================================================================================================
    Private Function getUserFaultzoneText(ByVal connection_string As String, _
                             ByVal incoming_params(,) As String, _
                             ByVal level_2_qry_xml As System.Xml.XmlDocument, _
                             ByRef row_count As String) As DataSet
        Dim ds_user_fz_rec As New DataSet
        Dim ds_user_fz_desc As New DataSet

        Dim conn As New SqlConnection
        Dim qry_info(,) As Object = Nothing
        Dim output As New DataSet
        Try
            conn = General.initializeConnection(connection_string)
            ' The description query runs before the record query, so row_count ends as the record
            ' query's count when both run.
            If General.getQueryInfoFromXML("q_user_faultzone_desc", level_2_qry_xml, qry_info) Then
                row_count = _clsDBMsgs.q_user_faultzone_desc(conn, incoming_params, qry_info, ds_user_fz_desc)
            End If
            If General.getQueryInfoFromXML("q_user_faultzone_rec", level_2_qry_xml, qry_info) Then
                row_count = _clsDBMsgs.q_user_faultzone_rec(conn, incoming_params, qry_info, ds_user_fz_rec)
            End If

            output.DataSetName = "getUserFaultzoneText"
            ' Record rows are merged first, then the description rows, into one DataSet named
            ' after this method.
            output.Merge(ds_user_fz_rec)
            output.Merge(ds_user_fz_desc)

            Return output
        Catch ex As Exception
            ex.Source = "getBelmeMexAssetSummaryList"
            Throw ex
        Finally
            conn.Close()
            conn = Nothing
        End Try
    End Function

    Private Function getTestEventsBySegmentList(ByVal connection_string As String, _
                                    ByVal incoming_params(,) As String, _
                                    ByVal level_2_qry_xml As System.Xml.XmlDocument, _
                                    ByRef row_count As String) As DataSet
        Dim ds_test_events_by_segment As New DataSet

        Dim conn As New SqlConnection
        Dim q_info(,) As Object = Nothing

        Try
            conn = General.initializeConnection(connection_string)
            ' The query object also receives the database type, fixed here to SQL Server.
            If General.getQueryInfoFromXML("q_belmemex_test_event_by_segment", level_2_qry_xml, q_info) Then
                row_count = _clsDBTest.q_belmemex_test_event_by_segment(conn, _
                                                                incoming_params, _
                                                                q_info, _
                                                                BELMEMEX_DatabaseType.SQL_Server, _
                                                                ds_test_events_by_segment)
            End If
            ' The name is set even when no query definition is found, so the caller then gets an
            ' empty DataSet called "Test Events".
            ds_test_events_by_segment.DataSetName = "Test Events"
            Return ds_test_events_by_segment
        Catch ex As Exception
            ex.Source = "getTestEventsBySegmentList"
            Throw ex
        Finally
            conn.Close()
            conn = Nothing
            ds_test_events_by_segment = Nothing
        End Try
    End Function

    Private Function getTestEventsByAssetList(ByVal connection_string As String, _
                                    ByVal incoming_params(,) As String, _
                                    ByVal level_2_qry_xml As System.Xml.XmlDocument, _
                                    ByRef row_count As String) As DataSet
        Dim ds_test_events_by_asset As New DataSet

        Dim conn As New SqlConnection
        Dim q_info(,) As Object = Nothing

        Try
            conn = General.initializeConnection(connection_string)
            ' Reached through the lookup dispatcher, which may read row_count from the first cell
            ' of this result instead.
            If General.getQueryInfoFromXML("q_belmemex_test_event_by_asset", level_2_qry_xml, q_info) Then
                row_count = _clsDBTest.q_belmemex_test_event_by_asset(conn, _
                                                                incoming_params, _
                                                                q_info, _
                                                                BELMEMEX_DatabaseType.SQL_Server, _
                                                                ds_test_events_by_asset)
            End If
            ' Clearing the local in Finally does not affect the DataSet already handed back.
            ds_test_events_by_asset.DataSetName = "Test Events"
            Return ds_test_events_by_asset
        Catch ex As Exception
            ex.Source = "getTestEventsByAssetList"
            Throw ex
        Finally
            conn.Close()
            conn = Nothing
            ds_test_events_by_asset = Nothing
        End Try
    End Function

    Private Function getTestEventsByAssetListForPDPExport(ByVal connection_string As String, _
                                    ByVal incoming_params(,) As String, _
                                    ByVal level_2_qry_xml As System.Xml.XmlDocument, _
                                    ByRef row_count As String) As DataSet
        Dim ds_test_events_by_asset As New DataSet

        Dim conn As New SqlConnection
        Dim q_info(,) As Object = Nothing

        Try
            conn = General.initializeConnection(connection_string)
            ' The query definition name differs from the query-object method name called below.
            If General.getQueryInfoFromXML("q_belmemex_test_event_for_pdp_export", level_2_qry_xml, q_info) Then
                row_count = _clsDBTest.q_belmemex_test_event_by_asset_for_pdp_export(conn, _
                                                                incoming_params, _
                                                                q_info, _
                                                                BELMEMEX_DatabaseType.SQL_Server, _
                                                                ds_test_events_by_asset)
            End If
            ' The result has the same name as the other test-event lists, so callers cannot tell
            ' them apart by DataSetName.
            ds_test_events_by_asset.DataSetName = "Test Events"
            Return ds_test_events_by_asset
        Catch ex As Exception
            ex.Source = "getTestEventsByAssetListForPDPExport"
            Throw ex
        Finally
            conn.Close()
            conn = Nothing
            ds_test_events_by_asset = Nothing
        End Try
    End Function

    ''' <summary>
    ''' level_2_qry_xml is ByRef here, unlike the other methods. The return values of
    ''' getQueryInfoFromXML are not checked, so each call reuses whatever q_info holds.
    ''' </summary>
    Public Function getTestSetupDatasetByAsset(ByVal connection_string As String, ByVal incoming_params(,) As String, ByRef level_2_qry_xml As System.Xml.XmlDocument, _
                                        ByRef row_count As String) As DataSet
        Dim ds_numeric_instrument_settings As New DataSet
        Dim ds_all_instrument_settings As New DataSet
        Dim conn As SqlConnection = New SqlConnection
        Dim q_info(,) As Object = Nothing

        Try
            conn = General.initializeConnection(connection_string)

            'Numeric sets
            General.getQueryInfoFromXML("q_belmemex_ts_num_data_by_asset", level_2_qry_xml, q_info)
            ' Only the numeric-settings query sets row_count. The later queries' counts are
            ' ignored.
            row_count = _clsDBTest.q_belmemex_ts_num_data_by_asset(conn, incoming_params, q_info, ds_numeric_instrument_settings, Nothing)
            'List sets
            General.getQueryInfoFromXML("q_belmemex_ts_list_values", level_2_qry_xml, q_info)
            ' The list-values query gets an empty parameter array, so it is not narrowed to the
            ' asset.
            _clsDBTest.q_belmemex_ts_list_values(conn, New String(,) {}, q_info, ds_all_instrument_settings)
            ds_numeric_instrument_settings.Merge(ds_all_instrument_settings)
            ' Probe data from another method of this class, also with no parameters and an empty
            ' row count.
            ds_numeric_instrument_settings.Merge(getTestProbeDataset(connection_string, New String(,) {}, level_2_qry_xml, ""))
            'test location empty da dataset; will have to be completed by the customer
            ds_numeric_instrument_settings.Merge(getTestLocationDatasetByAsset(connection_string, changeParams(incoming_params, _
                    New String() {"asset_org_site", "asset_UUID", "test_type_id", "belmemex_as_sect_id", "count_only"}), level_2_qry_xml, ""))

            ' A narrower parameter set of site and asset identifiers, shared by the next two
            ' queries.
            Dim params(,) As String = changeParams(incoming_params, New String() {"asset_org_site", "asset_UUID"})
            ' A fresh DataSet before each reuse keeps tables from the previous query out of the
            ' next fill.
            ds_all_instrument_settings = New DataSet()
            General.getQueryInfoFromXML("q_belmemex_ts_test_locations_by_asset_id", level_2_qry_xml, q_info)
            _clsDBTest.q_belmemex_ts_test_locations_by_asset_id(conn, params, q_info, ds_all_instrument_settings, Nothing)

            ds_numeric_instrument_settings.Merge(ds_all_instrument_settings)
            ds_all_instrument_settings = New DataSet()
            General.getQueryInfoFromXML("q_belmemex_ts_probe", level_2_qry_xml, q_info)
            _clsDBTest.q_belmemex_ts_probe(conn, params, q_info, ds_all_instrument_settings, Nothing)

            ds_numeric_instrument_settings.Merge(ds_all_instrument_settings)
            ' Everything is merged into the numeric-settings DataSet, which is renamed and
            ' returned.
            ds_numeric_instrument_settings.DataSetName = "Test Setup"

            Return ds_numeric_instrument_settings
        Catch ex As Exception
            ex.Source = "getTestSetupDatasetByAsset"
            Throw ex
        Finally
            ' Only the connection is released. The DataSets go back to the caller or are left to
            ' the garbage collector.
            conn.Close()
        End Try
    End Function

End Class
End Namespace
