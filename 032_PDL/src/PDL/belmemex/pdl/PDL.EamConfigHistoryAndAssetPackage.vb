' Data-access members of the PDL partial class for removing mobile FCM tokens, writing and reading
' EAM configuration history, removing asset notes, and listing message classes, test descriptions
' and asset packages. Each reader builds a list of parameter names and a parallel list of values,
' with the SQL authentication connection string from _connectToken always first, and hands both
' with a request name to getList. Writers receive or build a DataSet and hand it to insertIntoDB
' or removeFromDB. The data_value column is unicode-encoded before the history insert and decoded
' after most history reads, so the two sides must stay matched. Error handling differs by group:
' the writers and removers turn exceptions into False, the list readers return Nothing, and the
' EAM readers and getAssetPackage rethrow.
Imports System.Xml
Imports belmemex.util
Imports belmemex.util.PDUtil

Namespace PDL.belmemex.pdl


    Partial Public Class PDL
        Implements System.ICloneable

#Region "BELMEMEX_FCM_TOKENS_REMOVE"
        ''' <summary>
        ''' Hands the caller's DataSet unchanged to removeFromDB under the request name
        ''' removeMobileFCMTokens. Any exception is absorbed and reported as False, so a False
        ''' result does not tell a refused removal from a thrown error.
        ''' </summary>
        Public Function removeMobileFCMTokens(ByRef mobile_fcm_token_dataset As DataSet) As Boolean

            Dim valid_execution As Boolean = False
            Try
                valid_execution = removeFromDB("removeMobileFCMTokens", mobile_fcm_token_dataset)
            Catch ex As Exception

                valid_execution = False

            End Try

            Return valid_execution


        End Function

#End Region 'BELMEMEX_FCM_TOKENS_REMOVE

#Region "PFI-EAM"

        ''' <summary>
        ''' Inserts configuration-history rows held in the table
        ''' q_belmemex_eam_configuration_history. It returns False without calling the database when
        ''' that table is not valid in the set, and also when anything throws, because the Catch is
        ''' empty. return_dataset is passed by reference straight through to insertIntoDB.
        ''' </summary>
        Public Function createEAMConfigurationHistory(ByRef new_entry_dataset As DataSet, Optional ByRef return_dataset As DataSet = Nothing, Optional is_imported_config As Boolean = False) As Boolean

            Dim valid_execution As Boolean = False
            ' DataSet is a reference type, so ds_tmp is the same object as new_entry_dataset and
            ' not a copy. The renames done below for imported configurations therefore change the
            ' caller's DataSet name and table name as well.
            Dim ds_tmp As DataSet = new_entry_dataset

            Try

                Dim datatable_name As String = "q_belmemex_eam_configuration_history"

                If General.isValidDatatable(ds_tmp, datatable_name) Then

                    'encode unicode data
                    unicodeEncodeDataColumn(new_entry_dataset, "data_value", "")
                    ' Encoding runs on data_value before the insert, and the getEAM history
                    ' readers below call unicodeDecodeDataColumn on the same column. Changing one
                    ' side means changing the other.
                    Dim insert_sp As String = "createEAMConfigurationHistory"
                    Dim skip_null_values_flag As Boolean = True

                    ' For an imported configuration, the request name, the DataSet name and the
                    ' table name are all switched to the import form, and skip_null_values_flag
                    ' goes to insertIntoDB as False instead of True. Example: with
                    ' is_imported_config True, the call becomes
                    ' insertIntoDB("insert_import_eam_configuration_history", ...) with the table
                    ' renamed eam_configuration_history.
                    If (is_imported_config = True) Then
                        insert_sp = "insert_import_eam_configuration_history"
                        ds_tmp.DataSetName = insert_sp
                        ds_tmp.Tables(datatable_name).TableName = "eam_configuration_history"
                        skip_null_values_flag = False
                    End If

                    ' The remaining arguments are the same on both paths. Only the request name,
                    ' the DataSet naming and the null flag differ.
                    valid_execution = insertIntoDB(insert_sp, ds_tmp, return_dataset, "", "", skip_null_values_flag, 1, "")
                End If

            Catch ex As Exception

            End Try

            Return valid_execution


        End Function

        ''' <summary>
        ''' Every filter defaults to an empty string and is sent as is, so callers pass only the
        ''' filters they need. count_only is turned into its string form by convertCountOnly, and
        ''' row_count is passed by reference through to getList, so whatever getList sets there
        ''' reaches the caller.
        ''' </summary>
        Public Function getEAMConfigurationHistory(Optional eam_uuid As String = "",
                                                   Optional eac_uuid As String = "",
                                                   Optional segment_uuid As String = "",
                                                   Optional gmt_min_date As String = "",
                                                   Optional gmt_max_date As String = "",
                                                   Optional eam_config_uuid As String = "",
                                                   Optional count_only As Boolean = False,
                                                   Optional ByRef row_count As String = "") As DataSet


            ' Names and values are paired by position: sConnectToken with the connection string,
            ' eam_uuid with eam_uuid, and so on. Adding a filter means inserting into both arrays
            ' at the same index.
            Dim param_array As String() = {"sConnectToken",
                                           "eam_uuid",
                                           "eac_uuid",
                                           "segment_uuid",
                                           "gmt_min_date",
                                           "gmt_max_date",
                                           "eam_config_uuid",
                                           "count_only"}

            Dim value_array As String() = {_connectToken.GetSqlAuthenticationConnectionString,
                                           eam_uuid,
                                           eac_uuid,
                                           segment_uuid,
                                           gmt_min_date,
                                           gmt_max_date,
                                           eam_config_uuid,
                                           convertCountOnly(count_only)}

            Try

                Dim ds_config_history As New DataSet
                ds_config_history = getList("getEAMConfigurationHistory", param_array, value_array, row_count, Nothing, "")

                ' Decoding reverses the encoding that createEAMConfigurationHistory applies,
                ' before the rows reach the caller.
                unicodeDecodeDataColumn(ds_config_history, "data_value", "")

                Return ds_config_history

            Catch ex As Exception

                ' Unlike getMsgClassList and getBelmeMexTestDescriptionList, the EAM readers pass
                ' exceptions on to the caller.
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Fetches history by eam_config_uuid alone through the same getEAMConfigurationHistory
        ''' request. No row count is carried back, since an empty literal is passed in its place.
        ''' </summary>
        Public Function getEAMConfigurationHistoryForExport(eam_config_uuid As String) As DataSet


            Dim param_array As String() = {"sConnectToken",
                                           "eam_config_uuid"}

            Dim value_array As String() = {_connectToken.GetSqlAuthenticationConnectionString,
                                           eam_config_uuid}
            Try

                Dim ds_config_history As New DataSet
                ds_config_history = getList("getEAMConfigurationHistory", param_array, value_array, "", Nothing, "")

                unicodeDecodeDataColumn(ds_config_history, "data_value", "")

                Return ds_config_history

            Catch ex As Exception

                Throw ex
            End Try

        End Function


        ''' <summary>
        ''' Uses the same request with get_latest sent as "1". eam_uuid is required here, while the
        ''' EAC and segment filters stay optional and default to empty strings.
        ''' </summary>
        Public Function getEAMLastConfigurationHistory(eam_uuid As String, Optional eac_uuid As String = "", Optional segment_uuid As String = "") As DataSet


            Dim param_array As String() = {"sConnectToken",
                                           "eam_uuid",
                                           "eac_uuid",
                                           "segment_uuid",
                                           "get_latest"}

            Dim value_array As String() = {_connectToken.GetSqlAuthenticationConnectionString,
                                           eam_uuid,
                                           eac_uuid,
                                           segment_uuid,
                                           "1"}

            Try

                Dim ds_config_history As New DataSet
                ds_config_history = getList("getEAMConfigurationHistory", param_array, value_array, "", Nothing, "")

                unicodeDecodeDataColumn(ds_config_history, "data_value", "")

                Return ds_config_history

            Catch ex As Exception

                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Works like getEAMLastConfigurationHistory but also sends show_data_value as "0". It
        ''' leaves out the unicode decode step that the other history readers perform.
        ''' </summary>
        Public Function getEAMLastConfigurationHistoryNoDataValue(eam_uuid As String, Optional eac_uuid As String = "", Optional segment_uuid As String = "") As DataSet


            Dim param_array As String() = {"sConnectToken",
                                           "eam_uuid",
                                           "eac_uuid",
                                           "segment_uuid",
                                           "get_latest",
                                           "show_data_value"}

            Dim value_array As String() = {_connectToken.GetSqlAuthenticationConnectionString,
                                           eam_uuid,
                                           eac_uuid,
                                           segment_uuid,
                                           "1",
                                           "0"}

            Try

                Dim ds_config_history As New DataSet
                ds_config_history = getList("getEAMConfigurationHistory", param_array, value_array, "", Nothing, "")

                Return ds_config_history

            Catch ex As Exception

                Throw ex
            End Try

        End Function


        'get config history template
        Public Function getEAMConfigurationHistoryTemplate() As DataSet

            ' structure_only "1" is the only value sent besides the connection string. The result
            ' still goes through the data_value decode like the other history reads.
            Dim param_array As String() = {"sConnectToken",
                                           "structure_only"}

            Dim value_array As String() = {_connectToken.GetSqlAuthenticationConnectionString,
                                           "1"}

            Try

                Dim ds_config_history As New DataSet
                ds_config_history = getList("getEAMConfigurationHistory", param_array, value_array, "", Nothing, "")

                unicodeDecodeDataColumn(ds_config_history, "data_value", "")

                Return ds_config_history

            Catch ex As Exception

                Throw ex
            End Try

        End Function

#End Region  'PFI-EAM

#Region "ASSET_MSGS_COMMON"


        'remove_all_msgs
        Public Function removeAllAssetMsgs(asset_org_site As String, asset_UUID As String) As Boolean


            ' Builds a one-row DataSet named delete_asset_msgs with an asset table of two untyped
            ' columns, and hands it to removeFromDB under the request name removeAssetNotes.
            Dim ds As New DataSet("delete_asset_msgs")
            Dim dt As New DataTable("asset")

            Dim column_names As String() = {"asset_org_site",
                                           "asset_UUID"}

            For Each col_name As String In column_names

                dt.Columns.Add(col_name)

            Next

            ' Values fill the columns in the order of column_names, so this array and column_names
            ' must keep the same order.
            dt.Rows.Add(New String() {"", asset_UUID})

            ds.Tables.Add(dt)

            Try

                ' The function name serves as the return variable. An exception from removeFromDB
                ' gives False instead of propagating.
                removeAllAssetMsgs = removeFromDB("removeAssetNotes", ds)

            Catch ex As Exception

                removeAllAssetMsgs = False

            End Try

        End Function

#End Region 'ASSET_MSGS_COMMON

        'a message classification corresponds to a boolean field in the Notifications database record that describes a type of message.
        Public Function getMsgClassList(Optional msg_class_id As String = "", Optional count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet

            ' An empty msg_class_id is sent unchanged. On any exception the method returns Nothing
            ' instead of throwing, so callers must check for Nothing before using the result.
            Dim param_array As String() = {"sConnectToken",
                                           "msg_class_id",
                                           "count_only"}

            Dim value_array As String() = {_connectToken.GetSqlAuthenticationConnectionString,
                                           msg_class_id,
                                           convertCountOnly(count_only)}

            Try

                getMsgClassList = getList("getMsgClassList", param_array, value_array, row_count, Nothing, "")

            Catch ex As Exception

                getMsgClassList = Nothing

            End Try

        End Function

        ''' <summary>
        ''' Follows the same pattern as getMsgClassList, keyed by test_type_id. It returns Nothing
        ''' on any exception, and row_count is passed by reference through to getList.
        ''' </summary>
        Public Function getBelmeMexTestDescriptionList(Optional test_type_id As String = "", Optional count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet


            Dim param_array As String() = {"sConnectToken",
                                           "test_type_id",
                                           "count_only"}

            Dim value_array As String() = {_connectToken.GetSqlAuthenticationConnectionString,
                                           test_type_id,
                                           convertCountOnly(count_only)}

            Try

                getBelmeMexTestDescriptionList = getList("getBelmeMexTestDescriptionList", param_array, value_array, row_count, Nothing, "")

            Catch ex As Exception

                getBelmeMexTestDescriptionList = Nothing

            End Try
        End Function

        '*****************************************
        '*         BelmeMex Method:                  *
        '*            getAssetPackage            *
        '*      Return Data Type-DataSet         *
        '*                                       *
        '*        Creation: 01/07/15 (mm/dd/yy)  *
        '*****************************************
        'UUID, org_site, db_id, as_type_code list
        'returns ds_asset_package containing:
        'q_belmemex_assets_wi_locations - data table containing the list of assets
        'q_belmemex_config_values - data table containing device data
        'q_test_events - data table containing test events
        'q_belmemex_tests - data table containing test data

        'treats ds_asset_package as the master.  All additions get merged into ds_asset_package.
        Public Function getAssetPackage(asset_org_site As String, asset_UUID As String, as_db_site As String, as_db_id As String, as_type_code As String, Optional include_tests As Boolean = False) As DataSet

            ' The master set starts as whatever getAssetDataSet returns. With include_tests False
            ' it is returned as is, with no test lookup at all.
            Dim ds_asset_package As DataSet
            Dim ds_test_list As DataSet
            Dim msg As String = ""
            Dim ds_test_data As DataSet = Nothing

            Try

                'get the asset package for the following values
                ds_asset_package = getAssetDataSet(asset_UUID, as_db_site, as_db_id, as_type_code, False, msg, ds_test_data)

                'return the asset package if we aren't including tests
                If (Not include_tests) Then

                    Return ds_asset_package

                End If

                'supply asset, return list of test time events (if any)
                ds_test_list = getTestEventsByAssetList("",
                                                        asset_UUID,
                                                        "",
                                                        "",
                                                        "",
                                                        "",
                                                        "",
                                                        "",
                                                        False,
                                                        "",
                                                        "",
                                                        False)

                'check for valid members and add BelmeMex data from each test into ds_asset_package
                If (Not General.isValidDataset(ds_test_list)) Then

                    'Invalid test_list - return ds_asset
                    Return ds_asset_package

                End If

                'merge the individual test data containers into ds_asset-detail
                For Each dr As DataRow In ds_test_list.Tables(0).Rows

                    ' Each row in the first table of the test list yields one
                    ' getBelmeMexTestDataDataSet call, keyed by that row's belmemex_as_sect_id,
                    ' test_type_id and gmt_event; gmt_event is given in two adjacent argument
                    ' positions. DataSet.Merge adds the returned tables and rows into the master,
                    ' so tables with matching names from several tests collect into one.
                    ds_asset_package.Merge(getBelmeMexTestDataDataSet("",
                                                                  asset_UUID,
                                                                  dr("belmemex_as_sect_id"),
                                                                  dr("test_type_id"),
                                                                  dr("gmt_event"),
                                                                  dr("gmt_event"),
                                                                  True,
                                                                  False,
                                                                  "",
                                                                  False,
                                                                  "",
                                                                  False))
                Next


                Return ds_asset_package

            Catch ex As Exception

                ' Any failure reaches the caller: in the asset fetch, the test list lookup or a
                ' merge.
                Throw ex

            End Try

        End Function

        '*****************************************
        '*         BelmeMex Method:                  *
        '*        updateAssetTestLocations       *
        '*      Return Data Type-Boolean         *
        '*                                       *
        '*        Create: 09/04/15 (mm/dd/yy)    *
        '*****************************************
        'Returns true if successful
        Public Function updateAssetTestLocations(asset_org_site As String, asset_UUID As String) As Boolean

            ' Unlike the list readers, this method builds its own request XML with
            ' buildInterfaceReqXML under belmemex_interface and sends it itself instead of going
            ' through getList.
            Dim param_array() As String = {"sConnectToken",
                                           "asset_UUID"}
            Dim value_array() As String = {_connectToken.GetSqlAuthenticationConnectionString,
                                           asset_UUID}

            Dim xmlDocument As XmlDocument

            'execution status return value
            Dim return_string As String = ""

            'name of interface or stored procedure
            Dim request As String = "updateAssetTestLocations"

            ' Starts False so that only a run that gets past both status checks returns True.
            updateAssetTestLocations = False

            Try

                xmlDocument = buildInterfaceReqXML("belmemex_interface",
                                                   request,
                                                   param_array,
                                                   value_array)

                ' The connection mode decides the transport. The SOAP interface receives the
                ' request name, the XML and the connection string again, while the local _PDS
                ' object takes only the XML. Both results are reduced to their InnerXml string.
                If _connectToken.isWebServices Then

                    'define return string
                    ' call ISOAP interface.  Return a successful process run - 1
                    return_string = _ISOAP.runSoapInterface("updateAssetTestLocations",
                                                            xmlDocument,
                                                            "",
                                                            _connectToken.GetSqlAuthenticationConnectionString).InnerXml

                Else

                    return_string = _PDS.updateAssetTestLocations(xmlDocument).InnerXml

                End If

                ' Both checks run on the returned string in this order. The run counts as
                ' successful only when neither throws, since any exception lands in the Catch and
                ' yields False.
                Call checkForWebServicesReturnValues(return_string)

                'check return status
                Call checkReturnStatus(return_string)

                updateAssetTestLocations = True

            Catch ex As Exception

                updateAssetTestLocations = False

            End Try

        End Function

        ''' <summary>
        ''' Global is written in brackets because it is a Visual Basic keyword and must be escaped
        ''' to serve as a member name. The members carry the explicit values 1 and 2.
        ''' </summary>
        Public Enum asset_warning_reference_type
            [Global] = 1
            Local = 2
        End Enum


    End Class

End Namespace
