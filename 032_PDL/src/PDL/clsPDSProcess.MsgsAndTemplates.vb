' Reads message, message-template, asset-message, test-setup, AA and fault-zone template data, and
' runs a few deletes and segment moves. Each read opens a connection with initializeConnection,
' looks up a named query in level_2_qry_xml with getQueryInfoFromXML, and runs the matching method
' on _clsDBMsgs, _clsDBTest or _clsDBAsset into a scratch dataset. That dataset is merged into a
' result dataset and cleared before the next step. Parameters travel as rows of three strings
' starting with a name and a value; changeParams narrows a caller's full list to the names one
' query needs, and doesParamExist tests whether a name is present. Most methods wrap failures in a
' new Exception with a Source tag and rethrow it, while changeParams and doesParamExist return
' Nothing or False instead.
Imports System.Data
Imports System.Data.SqlClient 'access to MS Sql Server
Imports System.Security.Cryptography
Imports System.Xml 'For XMLDocument
Imports belmemex.util.General
Imports belmemex.util.Globals

Namespace PDL
Partial Public Class clsPDSProcess

    ''' <summary>
    ''' Builds the template result from six queries run in a fixed order. msg_tmp, msg_blob_tmp and
    ''' msg_value_list get the blank tmp_params row instead of the caller's filters, while num_tmp,
    ''' chr_tmp and asset_msg_tmp get incoming_params. Each result table is named after its query,
    ''' which is why the lookups below read tables by that name.
    ''' </summary>
    Protected Function getMsgTemplate(ByVal connection_string As String, ByVal incoming_params As String(,), ByVal level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet
        Dim dsUnion As New Global.belmemex.util.BelmemexDataset
        Dim dTmp As New Global.belmemex.util.BelmemexDataset
        ' tmp_params is a single parameter row with three cells (bounds 0 to 0 by 0 to 2), filled
        ' with "" below, so those queries receive one row rather than an array of Nothing entries.
        Dim tmp_params(0, 2) As String
        Dim qry_details(,) As Object = Nothing
        Dim msgConn As SqlConnection = New SqlConnection
        Dim strDataValue As String = ""
        Try
            tmp_params(0, 0) = ""
            tmp_params(0, 1) = ""
            tmp_params(0, 2) = ""

            msgConn = initializeConnection(connection_string)

            'get the msg info
            getQueryInfoFromXML("q_belmemex_msg_tmp", level_2_qry_xml, qry_details)
            _clsDBMsgs.q_belmemex_msg_tmp(msgConn, tmp_params, qry_details, dTmp)
            'Quick fix to change UUID column name to msg_UUID, so that it doesn't violate constraint when sending back to client
            dTmp.Tables("q_belmemex_msg_tmp").Columns.Remove("data_value")
            dTmp.Tables("q_belmemex_msg_tmp").Columns.Add("data_value", strDataValue.GetType())
            dTmp.Tables("q_belmemex_msg_tmp").Columns("UUID").ColumnName = "msg_UUID"
            ' Merge copies dTmp's tables into dsUnion by table name. Clear then empties the rows
            ' but keeps the tables, so later merges carry these now-empty tables again and add no
            ' repeat rows from them.
            dsUnion.Merge(dTmp)
            dTmp.Clear()

            getQueryInfoFromXML("q_belmemex_msg_num_tmp", level_2_qry_xml, qry_details)
            _clsDBMsgs.q_belmemex_msg_num_tmp(msgConn, incoming_params, qry_details, dTmp)
            ' Columns.Add with only a name creates a String column, so each num_tmp row gains
            ' empty msg_id and data_value cells next to the fetched ones.
            dTmp.Tables("q_belmemex_msg_num_tmp").Columns.Add("msg_id")
            dTmp.Tables("q_belmemex_msg_num_tmp").Columns.Add("data_value")
            dsUnion.Merge(dTmp)
            dTmp.Clear()

            getQueryInfoFromXML("q_belmemex_msg_chr_tmp", level_2_qry_xml, qry_details)
            _clsDBMsgs.q_belmemex_msg_chr_tmp(msgConn, incoming_params, qry_details, dTmp)
            ' Same two String columns as for num_tmp, added to the chr_tmp rows.
            dTmp.Tables("q_belmemex_msg_chr_tmp").Columns.Add("msg_id")
            dTmp.Tables("q_belmemex_msg_chr_tmp").Columns.Add("data_value")
            dsUnion.Merge(dTmp)
            dTmp.Clear()

            getQueryInfoFromXML("q_belmemex_asset_msg_tmp", level_2_qry_xml, qry_details)
            _clsDBMsgs.q_belmemex_asset_msg_tmp(msgConn, incoming_params, qry_details, dTmp)
            dsUnion.Merge(dTmp)
            dTmp.Clear()

            getQueryInfoFromXML("q_belmemex_msg_blob_tmp", level_2_qry_xml, qry_details)
            _clsDBMsgs.q_belmemex_msg_blob_tmp(msgConn, tmp_params, qry_details, dTmp)
            dsUnion.Merge(dTmp)
            dTmp.Clear()

            getQueryInfoFromXML("q_belmemex_msg_value_list", level_2_qry_xml, qry_details)
            _clsDBMsgs.q_belmemex_msg_value_list(msgConn, tmp_params, qry_details, dTmp)
            dsUnion.Merge(dTmp)
            dTmp.Clear()

            Return dsUnion
        Catch ex As Exception
            Dim serr As New Exception("Error getting msg template", ex)
            serr.Source = "PDS::getMsgTemplate"
            Throw serr
        End Try
    End Function

    ''' <summary>
    ''' Uses the same merge chain as getMsgTemplate, but reads stored message data and renames or
    ''' retypes no columns. The msg, num, chr and blob list queries take incoming_params and pass ""
    ''' in the argument that getMsgByAsset fills with a UUID list. The asset list also takes
    ''' incoming_params, and only the value list uses the blank tmp_params row.
    ''' </summary>
    Protected Function getMsg(ByVal connection_string As String, ByVal incoming_params As String(,), ByVal level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet
        Dim dsUnion As New Global.belmemex.util.BelmemexDataset
        Dim dTmp As New Global.belmemex.util.BelmemexDataset
        Dim qry_details(,) As Object = Nothing
        Dim msgConn As SqlConnection = New SqlConnection
        Dim tmp_params(0, 2) As String
        Try
            tmp_params(0, 0) = ""
            tmp_params(0, 1) = ""
            tmp_params(0, 2) = ""

            msgConn = initializeConnection(connection_string)

            getQueryInfoFromXML("q_belmemex_msg", level_2_qry_xml, qry_details)
            _clsDBMsgs.q_belmemex_msg(msgConn, incoming_params, qry_details, "", dTmp)
            dsUnion.Merge(dTmp)
            dTmp.Clear()

            getQueryInfoFromXML("q_belmemex_msg_num_data", level_2_qry_xml, qry_details)
            _clsDBMsgs.q_belmemex_msg_num_data(msgConn, incoming_params, qry_details, "", dTmp)
            dsUnion.Merge(dTmp)
            dTmp.Clear()

            getQueryInfoFromXML("q_belmemex_msg_chr_data", level_2_qry_xml, qry_details)
            _clsDBMsgs.q_belmemex_msg_chr_data(msgConn, incoming_params, qry_details, "", dTmp)
            dsUnion.Merge(dTmp)
            dTmp.Clear()

            getQueryInfoFromXML("q_belmemex_msg_blob_data_list", level_2_qry_xml, qry_details)
            _clsDBMsgs.q_belmemex_msg_blob_data_list(msgConn, incoming_params, qry_details, "", dTmp)
            dsUnion.Merge(dTmp)
            dTmp.Clear()

            getQueryInfoFromXML("q_belmemex_asset_msg_list", level_2_qry_xml, qry_details)
            _clsDBMsgs.q_belmemex_asset_msg_list(msgConn, incoming_params, qry_details, dTmp)
            dsUnion.Merge(dTmp)
            dTmp.Clear()

            getQueryInfoFromXML("q_belmemex_msg_value_list", level_2_qry_xml, qry_details)
            _clsDBMsgs.q_belmemex_msg_value_list(msgConn, tmp_params, qry_details, dTmp)
            dsUnion.Merge(dTmp)
            dTmp.Clear()

            Return dsUnion
        Catch ex As Exception
            Dim serr As New Exception("Error getting msg", ex)
            serr.Source = "PDS::getMsg"
            Throw serr
        End Try
    End Function

    ''' <summary>
    ''' incoming_params is Object(,) here, not String(,). The asset message list is read first, and
    ''' the message, num, chr, blob and value list queries run only when that list has rows. With no
    ''' rows, the result holds just the empty list table.
    ''' </summary>
    Public Function getMsgByAsset(ByVal connection_string As String, ByVal incoming_params As Object(,), level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet
        Dim dTmp As New DataSet
        Dim dsUnion As New DataSet
        Dim qry_details(,) As Object = Nothing
        Dim msgConn As SqlConnection = New SqlConnection
        Dim tmp_params(0, 2) As String
        Dim tmp_UUID_params(0, 2) As String
        Try
            tmp_params(0, 0) = ""
            tmp_params(0, 1) = ""
            tmp_params(0, 2) = ""

            msgConn = initializeConnection(connection_string)

            ''since only one msg should be associated with an inst at given time, only get first row
            getQueryInfoFromXML("q_belmemex_asset_msg_list", level_2_qry_xml, qry_details)
            _clsDBMsgs.q_belmemex_asset_msg_list(msgConn, incoming_params, qry_details, dTmp)
            dsUnion.Merge(dTmp)
            dTmp.Clear()

            ''Get the child data associated with the parents
            If dsUnion.Tables("q_belmemex_asset_msg_list").Rows.Count > 0 Then
                ' The first row's msg_UUID becomes the single filter row ("UUID", value, "200").
                ' That row is passed together with strUUIDList to the four child queries.
                Dim msgUUID = dsUnion.Tables("q_belmemex_asset_msg_list").Rows(0)("msg_UUID").ToString
                tmp_UUID_params(0, 0) = "UUID"
                tmp_UUID_params(0, 1) = msgUUID
                tmp_UUID_params(0, 2) = "200"

                Dim strUUIDList As String
                ' Quotes each msg_UUID and joins them inside parentheses. For two rows holding A1
                ' and B2 the loop yields ('A1','B2'); for one row it yields ('A1').
                strUUIDList = "("
                For i = 0 To dsUnion.Tables(0).Rows.Count - 1
                    strUUIDList = strUUIDList & "'" & dsUnion.Tables("q_belmemex_asset_msg_list").Rows(i)("msg_UUID").ToString & "'"
                    ' Adds a comma only between items, so the last UUID is followed directly by
                    ' the closing parenthesis.
                    If i < dsUnion.Tables(0).Rows.Count - 1 Then strUUIDList = strUUIDList & ","
                Next
                strUUIDList = strUUIDList & ")"

                getQueryInfoFromXML("q_belmemex_msg", level_2_qry_xml, qry_details)
                _clsDBMsgs.q_belmemex_msg(msgConn, tmp_UUID_params, qry_details, strUUIDList, dTmp)
                dsUnion.Merge(dTmp)
                dTmp.Clear()

                getQueryInfoFromXML("q_belmemex_msg_num_data", level_2_qry_xml, qry_details)
                _clsDBMsgs.q_belmemex_msg_num_data(msgConn, tmp_UUID_params, qry_details, strUUIDList, dTmp)
                dsUnion.Merge(dTmp)
                dTmp.Clear()

                getQueryInfoFromXML("q_belmemex_msg_chr_data", level_2_qry_xml, qry_details)
                _clsDBMsgs.q_belmemex_msg_chr_data(msgConn, tmp_UUID_params, qry_details, strUUIDList, dTmp)
                dsUnion.Merge(dTmp)
                dTmp.Clear()

                getQueryInfoFromXML("q_belmemex_msg_blob_data_list", level_2_qry_xml, qry_details)
                _clsDBMsgs.q_belmemex_msg_blob_data_list(msgConn, tmp_UUID_params, qry_details, strUUIDList, dTmp)
                dsUnion.Merge(dTmp)
                dTmp.Clear()

                getQueryInfoFromXML("q_belmemex_msg_value_list", level_2_qry_xml, qry_details)
                ' As in the other readers, the value list ignores the asset filter and gets the
                ' blank tmp_params row.
                _clsDBMsgs.q_belmemex_msg_value_list(msgConn, tmp_params, qry_details, dTmp)
                dsUnion.Merge(dTmp)
                dTmp.Clear()
            End If

            Return dsUnion
        Catch ex As Exception
            Dim serr As New Exception("Error getting msg", ex)
            serr.Source = "PDS::getMsg"
            Throw serr
        End Try
    End Function


    ''' <summary>
    ''' Passes incoming_params straight to Delete_Asset_Msgs with Nothing as the last argument.
    ''' Returns True only after that call comes back; any failure is wrapped and rethrown, so
    ''' callers never receive False.
    ''' </summary>
    Friend Function removeAsScheduleBySchedID(ByVal connection_string As String, ByVal incoming_params As String(,), ByVal level_2_qry_xml As XmlDocument) As Boolean
        Dim msgConn As SqlConnection = New SqlConnection
        Try
            msgConn = initializeConnection(connection_string)
            _clsDBMsgs.Delete_Asset_Msgs(msgConn, incoming_params, Nothing)
            Return True
        Catch ex As Exception
            Dim serr As New Exception("Error removing msg by asset", ex)
            serr.Source = "PDS::getMsg"
            Throw serr
        End Try
    End Function

    ''' <summary>
    ''' Same body and call as removeAsScheduleBySchedID, so both delete through Delete_Asset_Msgs
    ''' with the caller's rows.
    ''' </summary>
    Friend Function removeMsgByAsset(ByVal connection_string As String, ByVal incoming_params As String(,), ByVal level_2_qry_xml As XmlDocument) As Boolean
        Dim msgConn As SqlConnection = New SqlConnection
        Try
            msgConn = initializeConnection(connection_string)
            _clsDBMsgs.Delete_Asset_Msgs(msgConn, incoming_params, Nothing)
            Return True
        Catch ex As Exception
            Dim serr As New Exception("Error removing msg by asset", ex)
            serr.Source = "PDS::getMsg"
            Throw serr
        End Try
    End Function

    ''' <summary>
    ''' Which blobs go is decided by the rows in data_to_delete_dataset, handed whole to
    ''' DeleteBlobData, not by named parameters. Returns True or throws the wrapped exception.
    ''' </summary>
    Friend Function removeMsgBlobByAsset(ByVal connection_string As String, ByVal data_to_delete_dataset As DataSet) As Boolean
        Dim msgConn As SqlConnection = New SqlConnection
        Try
            msgConn = initializeConnection(connection_string)
            _clsDBGlobals.DeleteBlobData(msgConn, data_to_delete_dataset)
            Return True
        Catch ex As Exception
            Dim serr As New Exception("Error removing msg blob by asset", ex)
            serr.Source = "PDS::getMsg"
            Throw serr
        End Try
    End Function

    ''' <summary>
    ''' Like removeMsgBlobByAsset, but hands the caller's dataset to DeleteSegment and tags failures
    ''' with its own Source.
    ''' </summary>
    Friend Function removeAllSegmentsBySite(ByVal connection_string As String, ByVal data_to_delete_dataset As DataSet) As Boolean
        Dim msgConn As SqlConnection = New SqlConnection
        Try
            msgConn = initializeConnection(connection_string)
            _clsDBGlobals.DeleteSegment(msgConn, data_to_delete_dataset)
            Return True
        Catch ex As Exception
            Dim serr As New Exception("Error removing segments by site", ex)
            serr.Source = "PDS::Remove Segments"
            Throw serr
        End Try
    End Function

    ''' <summary>
    ''' A single query whose scratch dataset is returned directly with no merge, with "" in the
    ''' UUID-list argument as in getMsg.
    ''' </summary>
    Protected Function getMsgBlobDataList(ByVal connection_string As String, ByVal incoming_params As String(,), ByVal level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet
        Dim dTmp As New Global.belmemex.util.BelmemexDataset
        Dim qry_details(,) As Object = Nothing
        Dim msgConn As SqlConnection = New SqlConnection
        Try
            msgConn = initializeConnection(connection_string)

            getQueryInfoFromXML("q_belmemex_msg_blob_data_list", level_2_qry_xml, qry_details)
            _clsDBMsgs.q_belmemex_msg_blob_data_list(msgConn, incoming_params, qry_details, "", dTmp)

            Return dTmp
        Catch ex As Exception
            Dim serr As New Exception("Error getting asset msg blob list", ex)
            serr.Source = "PDS::getAssetMsgList"
            Throw serr
        End Try
    End Function

    ''' <summary>
    ''' A single query returned directly. Unlike the message blob list, this call takes no extra
    ''' string argument.
    ''' </summary>
    Protected Function getScheduleMsgBlobDataList(ByVal connection_string As String, ByVal incoming_params As String(,), ByVal level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet
        Dim dTmp As New Global.belmemex.util.BelmemexDataset
        Dim qry_details(,) As Object = Nothing
        Dim msgConn As SqlConnection = New SqlConnection
        Try
            msgConn = initializeConnection(connection_string)

            getQueryInfoFromXML("q_belmemex_schedule_msg_blob_data_list_by_asset", level_2_qry_xml, qry_details)
            _clsDBMsgs.q_belmemex_schedule_msg_blob_data_list_by_asset(msgConn, incoming_params, qry_details, dTmp)

            Return dTmp
        Catch ex As Exception
            Dim serr As New Exception("Error getting schedule msg blob list", ex)
            serr.Source = "PDS::getScheduleMsgBlobDataList"
            Throw serr
        End Try
    End Function

    ''' <summary>
    ''' The audit counterpart of getScheduleMsgBlobDataList, with the same single query and direct
    ''' return.
    ''' </summary>
    Protected Function getScheduleAuditMsgBlobDataList(ByVal connection_string As String, ByVal incoming_params As String(,), ByVal level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet
        Dim dTmp As New Global.belmemex.util.BelmemexDataset
        Dim qry_details(,) As Object = Nothing
        Dim msgConn As SqlConnection = New SqlConnection
        Try
            msgConn = initializeConnection(connection_string)

            getQueryInfoFromXML("q_belmemex_schedule_audit_msg_blob_data_list_by_asset", level_2_qry_xml, qry_details)
            _clsDBMsgs.q_belmemex_schedule_audit_msg_blob_data_list_by_asset(msgConn, incoming_params, qry_details, dTmp)

            Return dTmp
        Catch ex As Exception
            Dim serr As New Exception("Error getting schedule audit msg blob list", ex)
            serr.Source = "PDS::getScheduleAuditMsgBlobDataList"
            Throw serr
        End Try
    End Function

    ''' <summary>
    ''' Merges the asset message list, filtered by incoming_params, with the unfiltered value list.
    ''' </summary>
    Protected Function getAssetMsgList(ByVal connection_string As String, ByVal incoming_params As String(,), ByVal level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet
        Dim dsUnion As New Global.belmemex.util.BelmemexDataset
        Dim dTmp As New Global.belmemex.util.BelmemexDataset
        Dim qry_details(,) As Object = Nothing
        Dim msgConn As SqlConnection = New SqlConnection
        ' This tmp_params is a zero-row array (bounds -1, -1), not the one blank row used by the
        ' other readers, so the value list query here gets no parameter rows at all.
        Dim tmp_params(,) As String = New String(-1, -1) {}
        Try
            msgConn = initializeConnection(connection_string)

            getQueryInfoFromXML("q_belmemex_asset_msg_list", level_2_qry_xml, qry_details)
            _clsDBMsgs.q_belmemex_asset_msg_list(msgConn, incoming_params, qry_details, dTmp)
            dsUnion.Merge(dTmp)
            dTmp.Clear()

            getQueryInfoFromXML("q_belmemex_msg_value_list", level_2_qry_xml, qry_details)
            _clsDBMsgs.q_belmemex_msg_value_list(msgConn, tmp_params, qry_details, dTmp)
            dsUnion.Merge(dTmp)
            dTmp.Clear()

            Return dsUnion
        Catch ex As Exception
            Dim serr As New Exception("Error getting asset msg list", ex)
            serr.Source = "PDS::getAssetMsgList"
            Throw serr
        End Try
    End Function

    ''' <summary>
    ''' No XML lookup runs, so qry_details stays Nothing, and incoming_params goes straight to
    ''' move_segment. Exceptions propagate as they are, with no wrapping or Source tag.
    ''' </summary>
    Protected Sub moveSegment(ByVal connection_string As String, ByVal incoming_params As String(,), ByVal level_2_qry_xml As XmlDocument, ByRef row_count As String)
        Dim msgConn As SqlConnection
        Dim qry_details(,) As Object = Nothing
        Try
            msgConn = initializeConnection(connection_string)

            _clsDBSegment.move_segment(msgConn, incoming_params, qry_details, Nothing)

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Same shape as moveSegment, calling reorder_segment with False as its fourth argument and
    ''' Nothing as its last.
    ''' </summary>
    Protected Sub reorderSegment(ByVal connection_string As String, ByVal incoming_params As String(,), ByVal level_2_qry_xml As XmlDocument, ByRef row_count As String)
        Dim msgConn As SqlConnection
        Dim qry_details(,) As Object = Nothing
        Try
            msgConn = initializeConnection(connection_string)

            _clsDBSegment.reorder_segment(msgConn, incoming_params, qry_details, False, Nothing)

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Failures are rethrown wrapped, with Source set.
    ''' </summary>
    Protected Function getTestSetupBelmeMexGlobal(ByVal connection_string As String, ByVal incoming_params As String(,), ByVal level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet

        Dim dsUnion As New Global.belmemex.util.BelmemexDataset
        Dim dTmp As New Global.belmemex.util.BelmemexDataset
        Dim qry_details(,) As Object = Nothing
        Dim msgConn As SqlConnection = New SqlConnection
        Try
            msgConn = initializeConnection(connection_string)

            ' Reads the test setup rows and then their data rows, both filtered by the same
            ' incoming_params. The Return after End Try is reached only when neither query threw.
            getQueryInfoFromXML("q_belmemex_ts_by_belmemex_global", level_2_qry_xml, qry_details)
            _clsDBTest.q_belmemex_ts_by_belmemex_global(msgConn, incoming_params, qry_details, dTmp)
            dsUnion.Merge(dTmp)
            dTmp.Clear()

            getQueryInfoFromXML("q_belmemex_ts_data_by_belmemex_global", level_2_qry_xml, qry_details)
            _clsDBTest.q_belmemex_ts_data_by_belmemex_global(msgConn, incoming_params, qry_details, dTmp)
            dsUnion.Merge(dTmp)
            dTmp.Clear()
        Catch ex As Exception
            Dim serr As New Exception("Error getting test setup", ex)
            serr.Source = "PDS::getTestSetupBelmeMexGlobal"
            Throw serr
        End Try

        Return dsUnion

    End Function

    ''' <summary>
    ''' Builds the result on dTmp itself: AA rows first, then asset groups into dAAGroup and mlocs
    ''' into dAAMlocs, merged in at the end. The returned set is named "getUserAAByTmpID", the same
    ''' as in getUserAATemplate. Exceptions are rethrown unwrapped.
    ''' </summary>
    Private Function getGlobalAATemplate(ByVal connection_string As String, ByVal incoming_params As String(,), ByVal level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet
        Dim dTmp As New Global.belmemex.util.BelmemexDataset
        Dim dsUnion As New DataSet
        Dim dAAGroup As New DataSet
        Dim dAAMlocs As New DataSet
        dTmp.DataSetName = "getUserAAByTmpID"
        Dim msgConn As SqlConnection = New SqlConnection
        Dim qry_details(,) As Object = Nothing
        Dim qry_details2(,) As Object = Nothing
        Try
            msgConn = initializeConnection(connection_string)

            'Get all AA info
            getQueryInfoFromXML("q_belmemex_aa_by_belmemex_global", level_2_qry_xml, qry_details2)
            Dim q7_params() As String = {"belmemex_g_aa_id", "count_only"}
            ' Keeps only belmemex_g_aa_id and count_only, in that order. For incoming rows
            ' (site,x), (count_only,0), (BELMEMEX_G_AA_ID,5), row 0 becomes belmemex_g_aa_id with
            ' 5 and row 1 becomes count_only with 0.
            Dim q_params7(,) As String = changeParams(incoming_params, q7_params)
            _clsDBTest.q_belmemex_aa_by_belmemex_global(msgConn, q_params7, qry_details2, dTmp)

            ' Adds user_defined and date_created as String columns when the AA query did not
            ' return them, so the first table holds both columns either way.
            If dTmp.Tables(0) IsNot Nothing Then
                Dim aa_cols() As String = {"user_defined", "date_created"}
                Dim aa_col As String
                For Each aa_col In aa_cols
                    If dTmp.Tables(0).Columns.Contains(aa_col) = False Then
                        dTmp.Tables(0).Columns.Add(aa_col)
                    End If
                Next
            End If

            getQueryInfoFromXML("q_belmemex_section_by_asset_id", level_2_qry_xml, qry_details)
            Dim q1_params() As String = {"count_only"}
            Dim q_params1(,) As String = changeParams(incoming_params, q1_params)
            'Getting all asset groups
            getQueryInfoFromXML("q_belmemex_aa_mlocs_grp_by_asset_type", level_2_qry_xml, qry_details)
            ' q_params1 holds only count_only, so the group query is not narrowed to one AA id.
            _clsDBTest.q_belmemex_aa_mlocs_grp_by_asset_type(msgConn, q_params1, qry_details, dAAGroup)

            'Getting all asset groups + mlocs for the AAs
            Dim q2_params() As String = {"belmemex_g_aa_id", "count_only"}
            Dim q_params2(,) As String = changeParams(incoming_params, q2_params)
            getQueryInfoFromXML("q_belmemex_aa_mlocs_by_belmemex_global", level_2_qry_xml, qry_details)
            ' Unlike the group query, the mlocs query is narrowed by belmemex_g_aa_id through
            ' q_params2.
            _clsDBTest.q_belmemex_aa_mlocs_by_belmemex_global(msgConn, q_params2, qry_details, dAAMlocs)

            'Adding data to belmemex dataset
            dTmp.Merge(dAAGroup)
            ' Groups are merged before mlocs, and both go onto the AA tables already in dTmp.
            dTmp.Merge(dAAMlocs)

            Return dTmp
        Catch ex As Exception
            Throw ex
        End Try


    End Function

    ''' <summary>
    ''' Same shape as getGlobalAATemplate but keyed by user_g_aa_id. It also runs
    ''' q_belmemex_section_by_asset_id into dsUnion with only count_only, and that result is merged
    ''' into dTmp first.
    ''' </summary>
    Private Function getUserAATemplate(ByVal connection_string As String, ByVal incoming_params As String(,), ByVal level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet
        Dim dTmp As New Global.belmemex.util.BelmemexDataset
        Dim dsUnion As New DataSet
        Dim dAAGroup As New DataSet
        Dim dAAMlocs As New DataSet
        dTmp.DataSetName = "getUserAAByTmpID"
        Dim msgConn As SqlConnection = New SqlConnection
        Dim qry_details(,) As Object = Nothing
        Dim qry_details2(,) As Object = Nothing
        Try
            msgConn = initializeConnection(connection_string)

            'Get all AA info
            getQueryInfoFromXML("q_belmemex_aa_by_user_global", level_2_qry_xml, qry_details2)
            Dim q7_params() As String = {"user_g_aa_id", "count_only"}
            Dim q_params7(,) As String = changeParams(incoming_params, q7_params)
            _clsDBTest.q_belmemex_aa_by_user_global(msgConn, q_params7, qry_details2, dTmp)

            If dTmp.Tables(0) IsNot Nothing Then
                Dim aa_cols() As String = {"user_defined", "date_created"}
                Dim aa_col As String
                For Each aa_col In aa_cols
                    If dTmp.Tables(0).Columns.Contains(aa_col) = False Then
                        dTmp.Tables(0).Columns.Add(aa_col)
                    End If
                Next
            End If

            getQueryInfoFromXML("q_belmemex_section_by_asset_id", level_2_qry_xml, qry_details)
            Dim q1_params() As String = {"count_only"}
            Dim q_params1(,) As String = changeParams(incoming_params, q1_params)
            'Getting all asset groups
            _clsDBAsset.q_belmemex_section_by_asset_id(msgConn, q_params1, qry_details, dsUnion)

            'Getting all asset groups + mlocs for the AAs
            getQueryInfoFromXML("q_belmemex_aa_mlocs_grp_by_asset_type", level_2_qry_xml, qry_details)
            _clsDBTest.q_belmemex_aa_mlocs_grp_by_asset_type(msgConn, q_params1, qry_details, dAAGroup)

            Dim q2_params() As String = {"user_g_aa_id", "count_only"}
            Dim q_params2(,) As String = changeParams(incoming_params, q2_params)

            'Adding data to belmemex dataset
            dTmp.Merge(dsUnion)
            dTmp.Merge(dAAGroup)
            dTmp.Merge(dAAMlocs)

            Return dTmp
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Runs the fault zone record query into dTmp and the description query into dFZones, both
    ''' filtered by user_g_aa_id, faultzone_id and count_only. The descriptions are then merged into
    ''' dTmp.
    ''' </summary>
    Private Function getUserFaultZoneTextTemplate(ByVal connection_string As String, ByVal incoming_params As String(,), ByVal level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet
        Dim dTmp As New Global.belmemex.util.BelmemexDataset
        Dim msgConn As SqlConnection = New SqlConnection
        Dim qry_details(,) As Object = Nothing

        Dim dFZones As New Global.belmemex.util.BelmemexDataset
        Dim msgConnMlocs As SqlConnection = New SqlConnection
        Dim qry_detailsFZones(,) As Object = Nothing

        Try
            msgConn = initializeConnection(connection_string)

            getQueryInfoFromXML("q_user_faultzone_rec_tmp", level_2_qry_xml, qry_details)
            Dim q1_params As String() = {"user_g_aa_id", "faultzone_id", "count_only"}
            Dim q_params(,) As String = changeParams(incoming_params, q1_params)
            _clsDBMsgs.q_user_faultzone_rec_tmp(msgConn, q_params, qry_details, dTmp)

            getQueryInfoFromXML("q_user_faultzone_desc_tmp", level_2_qry_xml, qry_detailsFZones)
            ' Built from the same inputs as q_params, so it gives equal contents in a separate
            ' array.
            Dim q_paramsFZ(,) As String = changeParams(incoming_params, q1_params)
            _clsDBMsgs.q_user_faultzone_desc_tmp(msgConn, q_paramsFZ, qry_detailsFZones, dFZones)
            dTmp.Merge(dFZones)
            Return dTmp
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Private Function getUserMlocBaseTypeDescTemplate(ByVal connection_string As String, ByVal incoming_params As String(,), ByVal level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet
        Dim dTmp As New Global.belmemex.util.BelmemexDataset
        Dim msgConn As SqlConnection = New SqlConnection
        Dim qry_details(,) As Object = Nothing
        Try
            msgConn = initializeConnection(connection_string)

            getQueryInfoFromXML("q_user_mloc_base_type_desc_list", level_2_qry_xml, qry_details)
            ' With an empty name list, changeParams returns an array with upper bound -1, that is
            ' zero rows by three columns, so the query gets no parameter rows whatever the caller
            ' sent.
            Dim q1_params As String() = {}
            Dim q_params(,) As String = changeParams(incoming_params, q1_params)
            _clsDBMsgs.q_user_mloc_base_type_desc_tmp(msgConn, q_params, qry_details, dTmp)
            Return dTmp
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Selects parameter rows by name, ignoring case, for one query. Requested names appear with
    ''' their requested spelling, and values come from the matching incoming row.
    ''' </summary>
    Private Function changeParams(ByVal incoming_params As String(,), ByVal new_param_list As String()) As String(,)
        Try
            'PASS IN ALL PARAMS THIS METHOD SWITCHES THEM OUT DEPENDING ON WHATS NEEDED FOR STORED PROCEDURE
            Dim incoming_param_string(CInt((incoming_params.Length / 3) - 1)) As String
            Dim counter As Integer = 0
            Dim array_loc As Integer = 0
            While counter * 3 < incoming_params.Length
                If incoming_params(counter, 0) IsNot Nothing Then
                    incoming_param_string(counter) = incoming_params(counter, 0).ToLower
                End If
                counter += +1
            End While

            ' The result has one row per requested name, but only found names fill rows, packed
            ' from the top; missing names leave trailing rows of Nothing. For example incoming
            ' {("BELMEMEX_G_AA_ID","7",t)} with list {"belmemex_g_aa_id","count_only"} gives row 0 =
            ' ("belmemex_g_aa_id","7",t) and row 1 all Nothing.
            Dim new_params(new_param_list.Length - 1, 2) As String
            counter = 0
            For Each param As String In new_param_list
                ' IndexOf returns the first match, so when a name repeats in incoming_params, the
                ' earliest row's value and third cell are the ones copied.
                array_loc = Array.IndexOf(incoming_param_string, param.ToLower)
                If array_loc >= 0 Then
                    new_params(counter, 0) = param
                    new_params(counter, 1) = incoming_params(array_loc, 1)
                    new_params(counter, 2) = incoming_params(array_loc, 2)
                    counter += +1
                End If
            Next

            Return new_params
        Catch ex As Exception
            ' Any failure, such as a Nothing incoming_params or name list, makes the method return
            ' Nothing instead of throwing.
            ex.Source = "clsPDSProcess.changeParams"
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Unlike the first overload, names are matched with case kept. Names from extra_params_list
    ''' are searched after the incoming ones, and every output row stays at its requested position
    ''' instead of being packed.
    ''' </summary>
    Private Function changeParams(ByVal incoming_params As String(,), ByVal new_param_list As String(), ByVal extra_params_list As String(,)) As String(,)
        Try
            'PASS IN ALL PARAMS THIS METHOD SWITCHES THEM OUT DEPENDING ON WHATS NEEDED FOR STORED PROCEDURE
            Dim incoming_param_string(CInt(((incoming_params.Length + extra_params_list.Length) / 3) - 1)) As String
            Dim counter As Integer = 0
            While counter * 3 < incoming_params.Length
                If incoming_params(counter, 0) IsNot Nothing Then
                    incoming_param_string(counter) = incoming_params(counter, 0)
                End If
                counter += +1
            End While
            counter = 0
            While counter * 3 < extra_params_list.Length
                ' Extra names go after the incoming ones. With incoming rows a and b and one extra
                ' row c, the search array is [a, b, c].
                incoming_param_string(counter + (incoming_params.Length / 3)) = extra_params_list(counter, 0)
                counter += +1
            End While
            Dim new_params(new_param_list.Length - 1, 2) As String
            counter = 0
            For Each param As String In new_param_list
                new_params(counter, 0) = param
                ' An index times 3 below Length means the hit lies among the incoming rows.
                ' Requesting c gives index 2, and 6 is not below 6, so extras row 2 - 2 = 0 is
                ' read. On a duplicate name, the incoming row wins.
                If Array.IndexOf(incoming_param_string, param) >= 0 And (Array.IndexOf(incoming_param_string, param) * 3) < incoming_params.Length Then
                    new_params(counter, 1) = incoming_params(Array.IndexOf(incoming_param_string, param), 1)
                    new_params(counter, 2) = incoming_params(Array.IndexOf(incoming_param_string, param), 2)
                Else
                    ' A name found in neither list gives IndexOf -1, so the extras index becomes
                    ' -1 minus the incoming row count. That index is out of range, the exception
                    ' is caught, and the whole result is Nothing.
                    new_params(counter, 1) = extra_params_list(Array.IndexOf(incoming_param_string, param) - (incoming_params.Length / 3), 1)
                    new_params(counter, 2) = extra_params_list(Array.IndexOf(incoming_param_string, param) - (incoming_params.Length / 3), 2)
                End If
                counter += +1
            Next

            Return new_params
        Catch ex As Exception
            ex.Source = "clsPDSProcess.changeParams"
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Compares names after trimming and lowercasing both sides, so " Count_Only " matches
    ''' "count_only". Zero rows give False.
    ''' </summary>
    Private Function doesParamExist(ByVal incoming_params As String(,), ByVal param_to_search As String) As Boolean
        Dim isParamExist As Boolean = False
        Try
            For x As Integer = 0 To (incoming_params.Length / 3) - 1
                If incoming_params(x, 0).Trim.ToLower = param_to_search.Trim.ToLower Then
                    isParamExist = True
                    Exit For
                End If
            Next
            Return isParamExist
        Catch ex As Exception
            ' Any exception returns False, for example a row whose name is Nothing reached before
            ' a match.
            ex.Source = "clsPDSProcess.doesParamExist"
            Return False
        End Try
    End Function

End Class
End Namespace
