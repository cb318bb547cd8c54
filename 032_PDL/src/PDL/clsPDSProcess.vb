' Serves named data requests from a caller, builds DataSets by merging several lookup queries, and
' copies raw asset and segment rows between the database and incoming DataSets. getObjectFromDB
' finds a method of this class by name through reflection and passes the caller's parameter array,
' query XML and ByRef row count straight through to it. Raw reads get their table list from
' sync_application.xml and run one parameterized SELECT per table, merging only the tables that
' pass General.isValidDatatable. Raw writes use one transaction per DataSet: for each table they
' fetch the stored rows, merge in the incoming rows and let SqlCommandBuilder produce the insert
' or update commands. assemblyLocation must be set before any method that reads a Req XML file.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection
Imports System.Xml
Imports belmemex.util

Namespace PDL
Partial Public Class clsPDSProcess


    ''' <summary>
    ''' Query helper instances, one set per clsPDSProcess object; getAssetDataSet calls _clsDBModel
    ''' and _clsDBAsset directly, and createVirtualSegment and createAsset call _clsDBGlobals.
    ''' </summary>
    Dim _clsDBSite As New clsDBSiteQrys
    Dim _clsDBSegment As New clsDBSegmentQrys
    Dim _clsDBAsset As New clsDBAssetQrys
    Dim _clsDBModel As New clsModelQrys
    Dim _clsDBTest As New clsDBTestQrys
    Dim _clsDBGlobals As New clsDBGlobals
    Dim _clsDBAgent As New clsDBAgentQrys
    Dim _clsDBMsgs As New clsDBMsgQrys
    Dim _clsDBSchedule As New clsDBScheduleQrys
    Dim _clsDBReportQrys As New clsDBReportQrys
    Dim _clsDBImportCatchUpProcess As New clsDBImportCatchupProcess
    Dim _clsDBEACQrys As New clsDBEACQrys
    Dim _clsDBTimeSeriesQrys As New clsDBTimeSeriesQrys
    Dim _clsDBFaultzoneQrys As New clsDBFaultzoneQrys
    Dim _clsDBMobileQrys As New clsDBMobileQrys

    ''' <summary>
    ''' Base folder for every Req XML path; while it is Nothing, Path.Combine throws
    ''' ArgumentNullException, so every Req-based method fails.
    ''' </summary>
    Dim _assemblyLocation As String

    ''' <summary>
    ''' Each location helper joins assemblyLocation, the Req folder and one file name, e.g. "bin"
    ''' gives "bin\Req\InsertDef.xml".
    ''' </summary>
    Private Function InsertDefLocation() As String
        Return Path.Combine(_assemblyLocation, "Req", "InsertDef.xml")
    End Function
    Private Function UpdateDefLocation() As String
        Return Path.Combine(_assemblyLocation, "Req", "UpdateDef.xml")
    End Function
    Private Function DeleteDefLocation() As String
        Return Path.Combine(_assemblyLocation, "Req", "DeleteDef.xml")
    End Function
    ''' <summary>
    ''' The file named here holds source_table entries grouped by node_type; getTableListFromXML
    ''' reads it for both the raw reads and the isSyncTable check that guards the raw writes.
    ''' </summary>
    Private Function syncApplicationLocation() As String
        Return Path.Combine(_assemblyLocation, "Req", "sync_application.xml")
    End Function
    Private Function transformDefLocation() As String
        Return Path.Combine(_assemblyLocation, "Req", "TransformDef.xml")
    End Function

    Public Property assemblyLocation() As String
        Get
            Return Me._assemblyLocation
        End Get
        Set(ByVal value As String)
            Me._assemblyLocation = value
        End Set
    End Property

    ''' <summary>
    ''' The name lookup ignores case and includes non-public members, so Friend methods such as
    ''' getAssetDataSet can be reached. The target must accept (String, String(,), XmlDocument,
    ''' ByRef String) and return a DataSet. If no method has that name, GetMethod returns Nothing
    ''' and the Invoke call fails; if several overloads share the name, GetMethod throws
    ''' AmbiguousMatchException.
    ''' </summary>
    Public Function getObjectFromDB(ByVal interface_name As String, ByVal connection_string As String, _
                                    ByVal incoming_params(,) As String, _
                                    ByVal level_2_qry_xml As XmlDocument, _
                                    ByRef row_count As String) As DataSet

        Dim get_obj_type As Type = Me.GetType()
        Dim binding_flags As BindingFlags = BindingFlags.FlattenHierarchy Or _
                                            BindingFlags.Instance Or _
                                            BindingFlags.NonPublic Or _
                                            BindingFlags.Public Or _
                                            BindingFlags.Static Or _
                                            BindingFlags.IgnoreCase
        Dim get_list_info As MethodInfo = get_obj_type.GetMethod(interface_name, binding_flags)

        ' Reflection cannot bind a ByRef argument to a local, so row_count travels in slot 3 of
        ' this array and Invoke writes the callee's new value back into that slot.
        Dim params() As Object = {connection_string, incoming_params, level_2_qry_xml, row_count}

        Dim vck_ds As DataSet

        ' Any exception thrown inside the target reaches the caller wrapped in a
        ' TargetInvocationException.
        vck_ds = CType(get_list_info.Invoke(Me, params), DataSet)
        row_count = DirectCast(params(3), String)

        Return vck_ds

    End Function

    Friend Function getAdvAssetSearchParams(ByVal connection_string As String, _
                                     ByVal incoming_params(,) As String, _
                                     ByVal level_2_qry_xml As XmlDocument, _
                                     ByRef row_count As String) As DataSet

        Dim ds As New DataSet

        Try
            ' This makes 2 rows by 3 columns; only row 0 is filled, so row 1 stays Nothing. The
            ' Integer literals become the strings "1" and "3".
            Dim params(1, 2) As String
            params(0, 0) = "belmemex_as_class_id"
            params(0, 1) = 1 'current
            params(0, 2) = 3 'database

            ' Only this first query gets the fixed class parameters; the other four get
            ' incoming_params unchanged. Each call receives row_count ByRef, so the caller sees
            ' whatever the last call leaves in it.
            ds = getListFromDBUsingLookupXML("getAdvAssetSearchParams_1", connection_string, params, level_2_qry_xml, row_count) 'get class
            ds.Merge(getListFromDBUsingLookupXML("getAdvAssetSearchParams_2", connection_string, incoming_params, level_2_qry_xml, row_count)) 'get attributes requirements i.e., data_value = "1"
            ds.Merge(getListFromDBUsingLookupXML("getAdvAssetSearchParams_3", connection_string, incoming_params, level_2_qry_xml, row_count))  'get attributes
            ds.Merge(getListFromDBUsingLookupXML("getAdvAssetSearchParams_4", connection_string, incoming_params, level_2_qry_xml, row_count)) 'get unique attributes
            ds.Merge(getListFromDBUsingLookupXML("getAdvAssetSearchParams_5", connection_string, incoming_params, level_2_qry_xml, row_count))  'get models

            Return ds


        Catch ex As Exception
            ex.Source = "getAgent"
            Throw ex
        End Try
    End Function

    Friend Function getAssetDataSet(ByVal connection_string As String, _
                                    ByVal incoming_params(,) As String, _
                                    ByVal level_2_qry_xml As XmlDocument, _
                                    ByRef row_count As String) As DataSet

        Dim ds As New DataSet
        Dim mfds As New DataSet

        ' The list, segment-list and drive queries below receive group_params, whose row 0 name is
        ' set to "asset_UUID"; the character and numeric data queries receive select_params
        ' instead.
        Dim select_params(,) As String = changeParams(incoming_params, {"UUID"})
        Dim group_params(,) As String = changeParams(incoming_params, {"UUID"})
        ' group_site_params is passed only to q_belmemex_groups.
        Dim group_site_params(,) As String = changeParams(incoming_params, _
                                                                       {"as_db_site", "as_db_id", "as_type_code"})

        Dim sql_conn As SqlConnection = Nothing
        Try
            group_params(0, 0) = "asset_UUID" ' has to be unique to complete the searches.  After edits
            ds = getListFromDBUsingLookupXML("getAssetsList", connection_string, group_params, level_2_qry_xml, row_count)
            ds.Merge(getListFromDBUsingLookupXML("getAssetsOnSegmentList", connection_string, group_params, level_2_qry_xml, row_count))
            ds.Merge(getListFromDBUsingLookupXML("getAssetChrData", connection_string, select_params, level_2_qry_xml, row_count))
            ds.Merge(getListFromDBUsingLookupXML("getAssetNumData", connection_string, select_params, level_2_qry_xml, row_count))
            ds.Merge(getListFromDBUsingLookupXML("getDriveOnAsset", connection_string, group_params, level_2_qry_xml, row_count))
            ' This connection serves only the three direct query-helper calls below; the Finally
            ' block closes it.
            sql_conn = General.initializeConnection(connection_string)
            Dim quriesData(,) As Object = Nothing
            ' quriesData is reused for all three queries, and each getQueryInfoFromXML call looks
            ' up its own query name in level_2_qry_xml before the helper runs.
            General.getQueryInfoFromXML("q_belmemex_mf_list", level_2_qry_xml, quriesData)
            _clsDBModel.q_belmemex_mf_list(sql_conn, New String(,) {}, quriesData, mfds)
            ds.Merge(mfds)
            ' Merge copies the rows into ds, so clearing mfds here leaves ds intact. Without the
            ' clear, the next helper would add its rows to those already in mfds, and those rows
            ' would be merged into ds a second time.
            mfds.Clear()
            General.getQueryInfoFromXML("q_belmemex_np_value_list", level_2_qry_xml, quriesData)
            _clsDBAsset.q_belmemex_np_value_list(sql_conn, New String(,) {}, quriesData, mfds)
            ds.Merge(mfds)
            mfds.Clear()
            General.getQueryInfoFromXML("q_belmemex_groups", level_2_qry_xml, quriesData)
            _clsDBAsset.q_belmemex_groups(sql_conn, group_site_params, quriesData, mfds)
            ds.Merge(mfds)
            mfds.Clear()

            Return ds


        Catch ex As Exception
            ex.Source = "getAssetDataSet"
            Throw ex
        Finally
            ' Runs on both success and failure; the connection stays Nothing if
            ' initializeConnection itself threw.
            If Not sql_conn Is Nothing AndAlso sql_conn.State <> ConnectionState.Closed Then
                sql_conn.Close()
            End If
        End Try

    End Function
    ''' <summary>
    ''' Uses the same lookup names as getAssetDataSet but passes incoming_params unchanged to all of
    ''' them, adds getAssetAA and the test setup data, and opens no connection of its own.
    ''' </summary>
    Friend Function getAssetCopyDataset(ByVal connection_string As String, _
                                    ByVal incoming_params(,) As String, _
                                    ByVal level_2_qry_xml As XmlDocument, _
                                    ByRef row_count As String) As DataSet

        Dim ds As New DataSet

        Try
            ds = getListFromDBUsingLookupXML("getAssetsList", connection_string, incoming_params, level_2_qry_xml, row_count)
            ds.Merge(getListFromDBUsingLookupXML("getAssetsOnSegmentList", connection_string, incoming_params, level_2_qry_xml, row_count))
            ds.Merge(getListFromDBUsingLookupXML("getAssetChrData", connection_string, incoming_params, level_2_qry_xml, row_count))
            ds.Merge(getListFromDBUsingLookupXML("getAssetNumData", connection_string, incoming_params, level_2_qry_xml, row_count))
            ds.Merge(getListFromDBUsingLookupXML("getAssetAA", connection_string, incoming_params, level_2_qry_xml, row_count))
            ds.Merge(getTestSetupDatasetByAsset(connection_string, incoming_params, level_2_qry_xml, row_count))

        Catch ex As Exception
            ex.Source = "getAssetCopyDataset"
            Throw ex
        End Try

        Return ds

    End Function

    ''' <summary>
    ''' Needs rows named asset_org_site, asset_UUID, count_only, gmt_last_updated and pending_only
    ''' in column 0 of incoming_params. The name index assumes three columns per row: 5 rows give
    ''' Length 15, so 15 / 3 - 1 = 4 and parm_list holds five names. A missing name makes
    ''' Array.IndexOf return -1, and reading row -1 throws IndexOutOfRangeException.
    ''' </summary>
    Friend Function getRawAssetDataset(ByVal connection_string As String, _
                                    ByVal incoming_params(,) As String, _
                                    ByVal level_2_qry_xml As XmlDocument, _
                                    ByRef row_count As String) As DataSet

        Dim ds As New DataSet
        Dim sql_conn As New SqlConnection
        Dim total_count As Integer = 0

        Try
            Dim parm_list(CInt((incoming_params.Length / 3) - 1)) As String

            For i = 0 To parm_list.Length - 1
                parm_list(i) = incoming_params(i, 0)
            Next

            Dim asset_org_site As String = incoming_params(Array.IndexOf(parm_list, "asset_org_site"), 1)
            Dim asset_UUID As String = incoming_params(Array.IndexOf(parm_list, "asset_UUID"), 1)
            ' CBool accepts "True", "False" or numeric text such as "1"; any other text throws
            ' InvalidCastException.
            Dim count_only As Boolean = CBool(incoming_params(Array.IndexOf(parm_list, "count_only"), 1))

            sql_conn = General.initializeConnection(connection_string)
            ' The per-table SELECTs are enlisted in this transaction. It is not committed here and
            ' ends when the Finally block closes the connection.
            Dim sql_trans As SqlTransaction = sql_conn.BeginTransaction

            ds = getRawAssetDatasetById(sql_conn, sql_trans, asset_org_site, asset_UUID, incoming_params(Array.IndexOf(parm_list, "gmt_last_updated"), 1), count_only, CBool(incoming_params(Array.IndexOf(parm_list, "pending_only"), 1)))

            ' In count mode each table's DataSet holds one row with a count column, and these are
            ' added up. E.g. counts 1 and 4 give row_count "5". ds.Clear then removes every row
            ' but keeps the tables, so the caller gets only the count.
            If count_only Then
                For Each dt As DataTable In ds.Tables
                    If General.isValidDatatable(dt) Then
                        total_count += dt.Rows(0).Item("count")
                    End If
                Next

                row_count = total_count
                ds.Clear()
            End If

        Catch ex As Exception
            ' Keeps a Source that a deeper method has already set, and fills it in only when it is
            ' empty.
            If ex.Source Is Nothing Then
                ex.Source = "getRawAssetDataset"
            End If
            Throw ex
        Finally
            If Not sql_conn Is Nothing Then
                If sql_conn.State <> ConnectionState.Closed Then
                    sql_conn.Close()
                End If
            End If
        End Try

        Return ds

    End Function
    ''' <summary>
    ''' The segment version of getRawAssetDataset: it needs segment_uuid, count_only,
    ''' gmt_last_updated and pending_only, each found by name in the same way, and it sums counts
    ''' the same way when count_only is true.
    ''' </summary>
    Friend Function getRawSegmentDataset(ByVal connection_string As String, _
                                   ByVal incoming_params(,) As String, _
                                   ByVal level_2_qry_xml As XmlDocument, _
                                   ByRef row_count As String) As DataSet

        Dim ds As New DataSet
        Dim sql_conn As SqlConnection = Nothing
        Dim total_count As Integer = 0
        Dim segment_uuid As String
        Dim count_only As Boolean
        Dim gmt_last_updated As String
        Dim pending_only As String

        Try
            Dim parm_list(CInt((incoming_params.Length / 3) - 1)) As String

            For i = 0 To parm_list.Length - 1
                parm_list(i) = incoming_params(i, 0)
            Next

            segment_uuid = incoming_params(Array.IndexOf(parm_list, "segment_uuid"), 1)
            count_only = CBool(incoming_params(Array.IndexOf(parm_list, "count_only"), 1))
            gmt_last_updated = incoming_params(Array.IndexOf(parm_list, "gmt_last_updated"), 1)
            pending_only = incoming_params(Array.IndexOf(parm_list, "pending_only"), 1)

            sql_conn = General.initializeConnection(connection_string)
            Dim sql_trans As SqlTransaction = sql_conn.BeginTransaction

            ds = getRawSegmentDatasetById(sql_conn, sql_trans, segment_uuid, gmt_last_updated, count_only, CBool(pending_only))



            If count_only Then
                For Each dt As DataTable In ds.Tables
                    If General.isValidDatatable(dt) Then
                        total_count += dt.Rows(0).Item("count")
                    End If
                Next

                row_count = total_count
                ds.Clear()

            End If

        Catch ex As Exception
            If ex.Source Is Nothing Then
                ex.Source = "PDS::getRawSegmentDataset"
            End If
            Throw ex
        Finally
            If Not sql_conn Is Nothing Then
                If sql_conn.State <> ConnectionState.Closed Then
                    sql_conn.Close()
                End If
            End If
        End Try

        sql_conn.Close()

        Return ds

    End Function

    ''' <summary>
    ''' Walks the segment tables in the order the sync file lists them. uuid_column starts empty and
    ''' becomes child_segment_uuid when segment_child is reached; it is never reset, so every table
    ''' listed after segment_child also receives child_segment_uuid.
    ''' </summary>
    Private Function getRawSegmentDatasetById(ByVal sql_conn As SqlConnection, _
                                              ByVal sql_trans As SqlTransaction, _
                                              ByVal segment_uuid As String, _
                                              Optional ByVal gmt_last_updated As String = "", _
                                              Optional ByVal count_only As Boolean = False, _
                                              Optional ByVal pending_only As Boolean = False) As DataSet

        Dim ds As New DataSet
        Dim temp_ds As New DataSet
        Dim uuid_column As String = ""

        Try
            Dim table_list() As String = getTableListFromXML(syncApplicationLocation, "segment")
            ' If the sync file cannot be read, getTableListFromXML throws and the error reaches the
            ' caller.
            For Each t In table_list
                If t = "segment_child" Then uuid_column = "child_segment_uuid"
                temp_ds = getRawSegmentTable(sql_conn, sql_trans, t, segment_uuid, uuid_column, gmt_last_updated, count_only, pending_only)
                ' A table that General.isValidDatatable rejects is dropped, so in count mode only
                ' the tables that pass this check add to the total.
                If General.isValidDatatable(temp_ds.Tables(t)) Then
                    ds.Merge(temp_ds)
                End If
            Next
        Catch ex As Exception
            Throw ex
        End Try

        Return ds

    End Function

    ''' <summary>
    ''' Each table listed for the asset node type is read by getRawAssetTable with the same site,
    ''' UUID, timestamp and mode arguments; only the tables that pass the validity check are merged.
    ''' </summary>
    Private Function getRawAssetDatasetById(ByVal sql_conn As SqlConnection, _
                                                   ByVal sql_trans As SqlTransaction, _
                                                   ByVal asset_org_site As String, _
                                                   ByVal asset_UUID As String, _
                                                   Optional ByVal gmt_last_updated As String = "", _
                                                   Optional ByVal count_only As Boolean = False, _
                                                   Optional ByVal pending_only As Boolean = False) As DataSet

        Dim ds As New DataSet

        Try
            Dim temp_ds As DataSet
            Dim table_list() As String = getTableListFromXML(syncApplicationLocation, "asset")
            For Each t In table_list
                temp_ds = getRawAssetTable(sql_conn, sql_trans, t, asset_org_site, asset_UUID, gmt_last_updated, count_only, pending_only)
                If General.isValidDatatable(temp_ds.Tables(t)) Then
                    ds.Merge(temp_ds)
                End If
            Next
        Catch ex As Exception
            Throw ex
        End Try

        Return ds

    End Function

    ''' <summary>
    ''' Reads the sync file again on every call and compares names by ordinal rules, ignoring case,
    ''' so "ASSET" matches a listed "asset". The insertRaw*Table methods call it before table_name
    ''' is joined into their SQL text.
    ''' </summary>
    Private Function isSyncTable(ByVal table_name As String, ByVal table_type As String) As Boolean
        Dim table_list() As String = getTableListFromXML(syncApplicationLocation, table_type)
        If table_list Is Nothing OrElse table_name Is Nothing Then Return False
        Return Array.Exists(table_list, Function(t) String.Equals(t, table_name, StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>
    ''' Selects the source_table children of the datasync root whose node_type equals table_type and
    ''' returns their table_name attributes in document order. table_type is joined into the XPath
    ''' text; the shown callers pass only "asset" or "segment".
    ''' </summary>
    Private Function getTableListFromXML(ByVal file_name As String, _
                                         ByVal table_type As String) As String()
        Dim xml_doc As New XmlDocument
        Dim table_node_list As XmlNodeList
        Dim table_list() As String

        Try
            xml_doc.Load(file_name)
            table_node_list = xml_doc.SelectNodes("/datasync/source_table[@node_type='" & table_type & "']")

            ' With no matching node, Count - 1 is -1, which gives an empty array, so callers'
            ' loops run zero times. Three matches give indices 0 to 2.
            ReDim table_list(table_node_list.Count - 1)

            If Not table_node_list Is Nothing Then
                For i = 0 To table_node_list.Count - 1
                    table_list(i) = table_node_list(i).Attributes("table_name").Value
                Next
            End If

        Catch ex As Exception
            ' Any failure, such as a missing file or a source_table without table_name, is
            ' passed on to the caller.
            Throw
        End Try

        Return table_list
    End Function

    ''' <summary>
    ''' Loads the insert definition whose element name matches incoming_dataset.DataSetName, reads
    ''' it into temp_ds, then lets filterColumns fill the two parameter arrays from both DataSets
    ''' before _clsDBGlobals.InsertDS runs. Every failure returns Nothing instead of throwing. This
    ''' includes a definition file that cannot be loaded, a DataSetName with no matching element, or
    ''' an insert error.
    ''' </summary>
    Friend Function createVirtualSegment(ByVal connection_string As String, _
                                         ByRef incoming_dataset As DataSet)
        Dim sql_conn As SqlConnection
        Dim doc As New XmlDocument
        Dim tr As XmlTextReader
        Dim temp_ds As New DataSet

        Try

            sql_conn = General.initializeConnection(connection_string)

            doc.Load(InsertDefLocation)

            ' GetElementsByTagName searches the whole document; Item(0) takes the first match and
            ' is Nothing when there is none, and the OuterXml call on it then throws.
            Dim element_str As String = doc.GetElementsByTagName(incoming_dataset.DataSetName).Item(0).OuterXml

            ' Parses the element's markup as a standalone document so ReadXml can build temp_ds
            ' from that one definition.
            tr = New XmlTextReader(element_str, XmlNodeType.Document, Nothing)

            temp_ds.ReadXml(tr)
            Dim result_ds As Object

            Dim virtual_segment_chr_params(,) As String = Nothing 'used for get name
            Dim asset_incoming_params(,) As String = Nothing 'used to get asset list

            filterColumns(incoming_dataset, temp_ds, virtual_segment_chr_params, asset_incoming_params)

            result_ds = _clsDBGlobals.InsertDS(sql_conn, incoming_dataset, temp_ds, virtual_segment_chr_params, asset_incoming_params, True, "", "", "1")

            createVirtualSegment = result_ds

        Catch ex As Exception
            createVirtualSegment = Nothing
        End Try


    End Function

    ''' <summary>
    ''' Follows the same steps as createVirtualSegment, but inserts through InsertAsset with
    ''' meas_loc_site added. Like createVirtualSegment, it returns Nothing on any error.
    ''' </summary>
    Friend Function createAsset(ByVal connection_string As String, _
                                ByRef incoming_dataset As DataSet, _
                                ByVal meas_loc_site As String)
        Dim sql_conn As SqlConnection
        Dim doc As New XmlDocument
        Dim tr As XmlTextReader
        Dim temp_ds As New DataSet

        Try

            sql_conn = General.initializeConnection(connection_string)

            doc.Load(InsertDefLocation)

            Dim element_str As String = doc.GetElementsByTagName(incoming_dataset.DataSetName).Item(0).OuterXml

            tr = New XmlTextReader(element_str, XmlNodeType.Document, Nothing)

            temp_ds.ReadXml(tr)
            Dim result_ds As Object

            Dim virtual_segment_chr_params(,) As String = Nothing 'used for get name
            Dim asset_incoming_params(,) As String = Nothing 'used to get asset list

            filterColumns(incoming_dataset, temp_ds, virtual_segment_chr_params, asset_incoming_params)

            result_ds = _clsDBGlobals.InsertAsset(sql_conn, incoming_dataset, temp_ds, virtual_segment_chr_params, asset_incoming_params, meas_loc_site, True)

            createAsset = result_ds

        Catch ex As Exception
            createAsset = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Writes every table of incoming_dataset, in the DataSet's table order, inside one
    ''' transaction. A failure in any table rolls back the tables already written and the exception
    ''' goes on to the caller. A DataSet that fails either validity check is skipped without error.
    ''' </summary>
    Friend Sub insertRawAsset(ByVal connection_string As String, _
                               ByRef incoming_dataset As DataSet)
        Dim sql_trans As SqlTransaction = Nothing

        If Not General.isValidDataset(incoming_dataset) Then Exit Sub
        If Not General.isValidDatatable(incoming_dataset.Tables(0)) Then Exit Sub

        Dim sql_conn As SqlConnection = Nothing
        Try
            sql_conn = General.initializeConnection(connection_string)
            sql_trans = sql_conn.BeginTransaction

            For Each dt As DataTable In incoming_dataset.Tables
                insertRawAssetTable(sql_conn, sql_trans, dt.TableName, dt)
            Next

            sql_trans.Commit()

            ' The connection is closed directly after the commit; the Finally block closes it only
            ' if it is still open.
            sql_conn.Close()
        Catch ex As Exception
            If Not sql_trans Is Nothing Then sql_trans.Rollback()
            Throw ex
        Finally
            If Not sql_conn Is Nothing AndAlso sql_conn.State <> ConnectionState.Closed Then
                sql_conn.Close()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' The segment counterpart of insertRawAsset, with the same single-transaction, all-or-nothing
    ''' write.
    ''' </summary>
    Friend Sub insertRawSegment(ByVal connection_string As String, _
                               ByRef incoming_dataset As DataSet)
        Dim sql_trans As SqlTransaction = Nothing

        If Not General.isValidDataset(incoming_dataset) Then Exit Sub
        If Not General.isValidDatatable(incoming_dataset.Tables(0)) Then Exit Sub

        Dim sql_conn As SqlConnection = Nothing
        Try
            sql_conn = General.initializeConnection(connection_string)
            sql_trans = sql_conn.BeginTransaction

            For Each dt As DataTable In incoming_dataset.Tables
                insertRawSegmentTable(sql_conn, sql_trans, dt.TableName, dt)
            Next

            sql_trans.Commit()

            sql_conn.Close()
        Catch ex As Exception
            sql_trans.Rollback()
            Throw ex
        Finally
            If Not sql_conn Is Nothing AndAlso sql_conn.State <> ConnectionState.Closed Then
                sql_conn.Close()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Writes one incoming table: it fetches the stored rows for that asset, merges the incoming
    ''' rows into them and saves the changes. It returns the number of rows affected, 0 when nothing
    ''' changed, and also 0 (the Integer default) when the input table fails the validity check.
    ''' </summary>
    Private Function insertRawAssetTable(ByRef sql_conn As SqlConnection, _
                                         ByRef sql_trans As SqlTransaction, _
                                         ByVal table_name As String, _
                                         ByRef incoming_datatable As DataTable) As Integer

        If Not General.isValidDatatable(incoming_datatable) Then
            Exit Function
        End If

        Dim asset_uuid As String
        Dim new_datatable As DataTable
        Dim sql As String = ""
        Dim ct As Integer
        Dim sql_adap As SqlDataAdapter
        Dim sql_cmd_build As SqlCommandBuilder
        Dim new_row As Boolean = True

        Try

            ' Only table names listed for the asset node type in the sync file get past this
            ' point, because the name is joined into the SELECT text.
            If Not isSyncTable(table_name, "asset") Then
                Throw New ArgumentException("Unknown asset table: " & table_name, "table_name")
            End If

            ' Used only for QuoteIdentifier; columns UUID and data_value give "table_name.[UUID],
            ' table_name.[data_value]". This select list makes the fetched table hold the same
            ' columns as the incoming one.
            Dim quote_builder As New SqlCommandBuilder
            new_datatable = New DataTable(incoming_datatable.TableName)
            If table_name.ToUpper = "ASSET" Then
                ' Only the first row's key drives the SELECT, so the rows in one incoming table
                ' are expected to share one asset.
                asset_uuid = incoming_datatable.Rows(0).Item("UUID")
            Else
                asset_uuid = incoming_datatable.Rows(0).Item("asset_UUID")
            End If
            For ct = 0 To incoming_datatable.Columns.Count - 1
                sql = sql & table_name & "." & quote_builder.QuoteIdentifier(incoming_datatable.Columns(ct).ColumnName)
                If ct <> incoming_datatable.Columns.Count - 1 Then
                    sql = sql & ", "
                End If

            Next

            If table_name.ToUpper = "ASSET" Then
                sql_adap = New SqlDataAdapter("SELECT " & sql & " FROM " & table_name & " WHERE (UUID = @asset_uuid)", sql_conn)
            Else
                sql_adap = New SqlDataAdapter("SELECT " & sql & " FROM " & table_name & " WHERE (asset_UUID = @asset_uuid)", sql_conn)
            End If
            sql_adap.SelectCommand.Parameters.AddWithValue("@asset_uuid", asset_uuid)
            ' The builder derives insert and update commands from this SELECT. GetUpdateCommand
            ' needs a key column in the result and throws InvalidOperationException without one.
            sql_cmd_build = New SqlCommandBuilder(sql_adap)
            ''Needed to redefine select because changes were made to the 
            sql_adap.SelectCommand.Transaction = sql_trans
            sql_adap.Fill(new_datatable)

            ' The insert or update choice is made once for the whole table: if any row is stored
            ' for the asset, the update command is prepared; otherwise the insert command is
            ' prepared.
            If new_datatable.Rows.Count > 0 Then
                new_row = False
            End If

            'if data is edited in the source env and written to this env
            Dim base_64_field As String = "data_value"
            Dim base64_s As String
            Dim base64_b() As Byte
            If incoming_datatable.Columns.Contains(base_64_field) Then
                'adding the ability to read base64 banary fields and convert back to bit array
                If new_datatable.Columns(base_64_field).DataType.FullName = "System.Byte[]" Then
                    If incoming_datatable.Rows.Count > 0 Then
                        ' Clone copies the columns and their types without rows, so each value is
                        ' converted to the stored type as it is assigned. Every incoming column
                        ' exists here because the select list was built from those columns.
                        Dim base64_dt As DataTable = new_datatable.Clone
                        For Each sel_r As DataRow In incoming_datatable.Rows
                            Dim new_r As DataRow = base64_dt.NewRow
                            Try
                                For Each dc As DataColumn In incoming_datatable.Columns
                                    If dc.ColumnName = base_64_field Then
                                        If Not sel_r.IsNull(base_64_field) Then
                                            base64_s = sel_r.Item(base_64_field)
                                            base64_b = Convert.FromBase64String(base64_s)
                                            new_r.Item(base_64_field) = base64_b
                                        End If
                                    Else
                                        new_r.Item(dc.ColumnName) = sel_r.Item(dc.ColumnName)
                                    End If
                                Next
                            Catch ex As Exception
                                'the value is not valid base64 or some other data error
                                Throw
                            End Try
                            base64_dt.Rows.Add(new_r)
                        Next
                        ' The decoded copy is merged, not the incoming table with its text values.
                        General.myMerge(new_datatable, base64_dt, False)

                    End If

                Else
                    General.myMerge(new_datatable, incoming_datatable, False)
                End If
            Else
                General.myMerge(new_datatable, incoming_datatable, False)
            End If

            ' The connection has a pending transaction, so the generated commands must be attached
            ' to it too, or SqlClient refuses to run them.
            If new_row Then
                If sql_adap.InsertCommand Is Nothing Then
                    sql_adap.InsertCommand = sql_cmd_build.GetInsertCommand
                End If
                sql_adap.InsertCommand.Transaction = sql_trans
            Else
                If sql_adap.UpdateCommand Is Nothing Then
                    sql_adap.UpdateCommand = sql_cmd_build.GetUpdateCommand
                End If
                sql_adap.UpdateCommand.Transaction = sql_trans
            End If

            ' GetChanges returns Nothing when merging left every row unchanged; in that case the
            ' write is skipped and 0 is returned.
            Dim changes_dt As DataTable = new_datatable.GetChanges

            If Not General.isValidDatatable(changes_dt) Then
                insertRawAssetTable = 0
            Else
                insertRawAssetTable = sql_adap.Update(new_datatable)
            End If


        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Writes one segment table by the same fetch, merge and save steps as insertRawAssetTable. It
    ''' keys on child_segment_uuid when the incoming table has that column, otherwise on
    ''' segment_uuid, and it reads every stored column. Update and insert commands are both prepared
    ''' because the merge can both change existing rows and add new ones.
    ''' </summary>
    Private Function insertRawSegmentTable(ByRef sql_conn As SqlConnection, _
                                             ByRef sql_trans As SqlTransaction, _
                                             ByVal table_name As String, _
                                             ByRef incoming_datatable As DataTable) As Integer

        If Not General.isValidDatatable(incoming_datatable) Then
            Exit Function
        End If

        Dim segment_uuid As String
        Dim uuid_column As String = "segment_uuid"
        Dim sql As String = ""

        Try

            If Not isSyncTable(table_name, "segment") Then
                Throw New ArgumentException("Unknown segment table: " & table_name, "table_name")
            End If

            If incoming_datatable.Columns.Contains("child_segment_uuid") Then uuid_column = "child_segment_uuid"
            Dim new_datatable As New DataTable(incoming_datatable.TableName)
            segment_uuid = incoming_datatable.Rows(0).Item(uuid_column)
            ' Only table_name and one of the two fixed column names are joined into the text;
            ' table_name has already passed the isSyncTable check, and the key value goes in as a
            ' parameter.
            sql = "SELECT " & table_name & ".* FROM " & table_name & " WHERE " & uuid_column & " = @segment_uuid"

            Dim sql_adap As New SqlDataAdapter(sql, sql_conn)
            sql_adap.SelectCommand.Parameters.AddWithValue("@segment_uuid", segment_uuid)
            Dim sql_cmd_build As New SqlCommandBuilder(sql_adap)

            ''Needed to redefine select because changes were made to the 
            sql_adap.SelectCommand.Transaction = sql_trans
            sql_adap.Fill(new_datatable)

            General.myMerge(new_datatable, incoming_datatable, True)
            If sql_adap.UpdateCommand Is Nothing Then
                sql_adap.UpdateCommand = sql_cmd_build.GetUpdateCommand
            End If
            sql_adap.UpdateCommand.Transaction = sql_trans

            If sql_adap.InsertCommand Is Nothing Then
                sql_adap.InsertCommand = sql_cmd_build.GetInsertCommand
            End If
            sql_adap.InsertCommand.Transaction = sql_trans

            Dim changes_dt As DataTable = new_datatable.GetChanges

            If Not General.isValidDatatable(changes_dt) Then
                insertRawSegmentTable = 0
            Else
                ' The write follows the merged new_datatable's row states.
                insertRawSegmentTable = sql_adap.Update(new_datatable)
            End If


        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Builds one parameterized SELECT for a single asset table, keyed on UUID for the asset table
    ''' itself and on asset_UUID for every other table. With count_only the result is a single row
    ''' with a count column. pending_only takes priority: when it is set, gmt_last_updated is
    ''' ignored, and when neither is given no extra filter is added.
    ''' </summary>
    Private Function getRawAssetTable(ByVal sql_conn As SqlConnection, _
                                      ByVal sql_trans As SqlTransaction, _
                                      ByVal table_name As String, _
                                      ByVal asset_org_site As String, _
                                      ByVal asset_UUID As String, _
                                      Optional ByVal gmt_last_updated As String = "", _
                                      Optional ByVal count_only As Boolean = False, _
                                      Optional ByVal pending_only As Boolean = False) As DataSet

        Dim ds As New DataSet
        Try
            Dim sql As String = "SELECT "
            If count_only Then
                sql += "COUNT(*) AS count "
            Else
                sql += table_name & ".* "
            End If


            Select Case table_name.ToLower
                Case "asset"
                    sql += "FROM " & table_name & " WHERE UUID= @asset_uuid"
                Case Else
                    sql += "FROM " & table_name & " WHERE asset_UUID= @asset_uuid"
            End Select

            Dim sql_adap As New SqlDataAdapter(sql, sql_conn)
            sql_adap.SelectCommand.Parameters.AddWithValue("@asset_uuid", asset_UUID)

            If pending_only Then
                sql_adap.SelectCommand.CommandText += " AND (lc_ispending IN (1,2,3))"
            ElseIf gmt_last_updated.Length <> 0 Then
                ' Keeps only rows updated strictly after the given time, so a caller can pass its
                ' last sync time and get only newer rows.
                sql_adap.SelectCommand.CommandText += " AND (gmt_last_updated > @gmt_last_updated)"
                sql_adap.SelectCommand.Parameters.AddWithValue("@gmt_last_updated", gmt_last_updated)

            End If

            ' The connection has a pending transaction, and SqlClient will not run a command on it
            ' unless that command is given the same transaction.
            sql_adap.SelectCommand.Transaction = sql_trans

            ' Loading the schema first gives the DataSet a table named table_name with its columns
            ' even when no row matches. Callers look the table up under that name through
            ' temp_ds.Tables(t).
            sql_adap.FillSchema(ds, SchemaType.Mapped, table_name)
            sql_adap.Fill(ds, table_name)


        Catch ex As Exception
            Throw ex
        End Try

        Return ds

    End Function

End Class
End Namespace
