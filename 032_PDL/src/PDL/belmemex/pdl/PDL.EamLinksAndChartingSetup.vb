Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports belmemex
Imports belmemex.util
Imports System.Text
Imports System.Net.Mail
Imports System.Windows.Forms

Namespace PDL.belmemex.pdl
    Partial Public Class PDL
        Implements ICloneable


#Region "Global Variables"
#End Region

        'Purpose		: gets the list of eams on a segment for an eac
        'Inputs		    : eac_UUID, segment_uuid
        'Outputs	    : Dataset
        'Error Codes	:
        '               : Version               : 3.2.12.60
        '               : Assembly Number       : 19
        '               : Modification History  :
        '   Date   Reason
        '2020.04.09 Original Code
        Public Function getEACEAMOnSegmentList(ByVal eac_UUID As String, Optional ByVal segment_uuid As String = "", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
            '--------------------------------------------------------------------------------
            Dim return_dataset As DataSet = Nothing
            ' Names and values are parallel arrays: entry n of one must match entry n of the
            ' other, starting with sConnectToken. Keep both in the same order when adding a
            ' parameter.
            Dim param_name_list As String() = {"sConnectToken", "eac_uuid", "segment_uuid", "count_only"}
            ' convertCountOnly turns the Boolean into the string form the request expects. The
            ' same helper is used for structure_only and show_all_tests.
            Dim param_value_list As String() = {_connectToken.GetSqlAuthenticationConnectionString, eac_UUID, segment_uuid, convertCountOnly(count_only)}

            '--------------------------------------------------------------------------------
            Try
                ' row_count is ByRef and is filled by getList, so callers pass a variable to read
                ' the count back.
                return_dataset = getList("getEACEAMOnSegmentList", param_name_list, param_value_list, row_count)
            Catch ex As Exception
                ' On failure the error is shown and Nothing is returned, so callers must check for
                ' Nothing.
                Debug.DisplayError(ex, "Error pdo 18581")
            End Try

            Return return_dataset
        End Function

#Region "create_remove eam links"

        Public Function removeEAMOnSegment(ByRef eam_on_segment_dataset As DataSet) As Boolean
            Dim success As Boolean = False
            Try
                ' The dataset and table names are set before removeFromDB, which receives the
                ' dataset under these names. Tables(0) must exist, or the exception leads to
                ' False.
                eam_on_segment_dataset.DataSetName = "delete_eam_on_segment"
                ' This renames the caller's table too, because the dataset is passed ByRef and
                ' changed in place.
                eam_on_segment_dataset.Tables(0).TableName = "q_belmemex_eam_on_segment"
                success = removeFromDB("removeEAMOnSegment", eam_on_segment_dataset)
            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 4674")
                success = False
            End Try
            Return success
        End Function
        Public Function createEAMOnSegment(ByRef incoming_dataset As DataSet, Optional ByRef return_dataset As DataSet = Nothing) As Boolean
            Dim success As Boolean = False

            Try
                incoming_dataset.DataSetName = "insert_eam_on_segment"
                ' The table name is set on the caller's first table. A dataset with no tables
                ' throws, and this returns False without showing an error.
                incoming_dataset.Tables(0).TableName = "eam_on_segment"
                success = insertIntoDB("insert_eam_on_segment", incoming_dataset, return_dataset)
            Catch ex As Exception
                ' No error is shown here, unlike the remove methods, so a False result carries no
                ' message.
                success = False
            End Try
            Return success
        End Function

        Public Function createEAMOnEAC(ByRef incoming_dataset As DataSet, Optional ByRef return_dataset As DataSet = Nothing) As Boolean
            Dim success As Boolean = False

            Try
                incoming_dataset.DataSetName = "insert_eam_on_eac"
                ' As with createEAMOnSegment, the caller's dataset is renamed in place, and any
                ' failure gives False with no message.
                incoming_dataset.Tables(0).TableName = "eam_on_eac"
                success = insertIntoDB("insert_eam_on_eac", incoming_dataset, return_dataset)
            Catch ex As Exception
                success = False
            End Try
            Return success
        End Function

        Public Function removeEAMOnEAC(ByRef eam_on_eac_dataset As DataSet) As Boolean
            Dim success As Boolean = False
            Try
                ' Unlike removeEAMOnSegment, the dataset and table names are passed to
                ' removeFromDB as the caller set them.
                success = removeFromDB("removeEAMOnEAC", eam_on_eac_dataset)
            Catch ex As Exception
                ' This shares its error text with removeEAMOnSegment and removeEAM, so the text
                ' alone does not show which removal failed.
                Debug.DisplayError(ex, "Error pdo 4674")
                success = False
            End Try
            Return success
        End Function

        Public Function removeEAM(ByRef eam_dataset As DataSet) As Boolean
            Dim success As Boolean = False
            Try
                ' The dataset goes to removeFromDB without renaming. Any exception gives False
                ' after the error is shown.
                success = removeFromDB("removeEAM", eam_dataset)
            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 4674")
                success = False
            End Try
            Return success
        End Function

#End Region

        'Purpose		: get the eam_on_eac schema
        'Inputs		    : 
        'Outputs	    : dataset
        'Error Codes	: 
        '               : Version               : 3.0.3.33
        '               : Assembly Number       : 66
        '               : Modification History  :
        '   Date   Reason
        '2024.06.06 Add pdo getEAMOnEACTemplate
        Public Function getEAMOnEACTemplate() As DataSet
            Dim return_dataset As DataSet = Nothing
            Dim param_name_list As String() = {"sConnectToken", "structure_only"}
            ' "1" asks for structure only, so the result carries the schema for building new
            ' eam_on_eac rows and no data.
            Dim param_value_list As String() = {_connectToken.GetSqlAuthenticationConnectionString, "1"}

            Try
                return_dataset = getList("getEAMOnEACTemplate", param_name_list, param_value_list)

            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 20430")
            End Try

            Return return_dataset
        End Function

        'Purpose		: gets a list of all eam_on_eacs that need to be picked up
        'Inputs		    : eam_UUID, eac_uuid, eam_serial, eac_user_serial
        'Outputs	    : dataset
        'Error Codes	: 
        '               : Version               : 3.0.3.33
        '               : Assembly Number       : 66
        '               : Modification History  :
        '   Date   Reason
        '2024.04.25 Add pdo getEAMOnEACList
        Public Function getEAMOnEACList(Optional ByVal eam_UUID As String = "", Optional ByVal eac_UUID As String = "", Optional ByVal eam_serial As String = "", Optional ByVal eac_user_serial As String = "", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
            Dim return_dataset As DataSet = Nothing
            Dim param_name_list As String() = {"sConnectToken", "eam_UUID", "eac_uuid", "eam_serial", "eac_user_serial", "count_only"}
            ' Empty-string defaults are passed as they are, so the request decides how to treat an
            ' unset filter.
            Dim param_value_list As String() = {_connectToken.GetSqlAuthenticationConnectionString, eam_UUID, eac_UUID, eam_serial, eac_user_serial, convertCountOnly(count_only)}

            Try
                return_dataset = getList("getEAMOnEACList", param_name_list, param_value_list, row_count)

            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 20450")
            End Try

            Return return_dataset
        End Function

        'Purpose		: creates an entry into eam_history
        'Inputs		    : eam_history_dataset, (optional):return_dataset, (optional):site_code
        'Outputs	    : true/false
        'Error Codes	:
        '               : Version               : 3.0.3.33
        '               : Assembly Number       : 67
        '               : Modification History  :
        '   Date   Reason
        '2024.04.01 Add function createEAMHistory
        Public Function createEAMHistory(ByRef eam_history_dataset As DataSet, Optional ByRef return_dataset As DataSet = Nothing, Optional site_code As String = "") As Boolean
            Dim result As Boolean = False
            ' incoming_ds and eam_history_dataset refer to the same object, so the encoding below
            ' changes the caller's dataset.
            Dim incoming_ds As DataSet = eam_history_dataset
            Dim table_name As String = "q_belmemex_eam_history"
            Dim site_ds As DataSet
            Dim site_dr As DataRow

            Try
                If isValidDatatable(incoming_ds, table_name) = True Then
                    ' Encoding happens before the site lookup. The caller's dataset therefore
                    ' holds byte arrays in data_value even when no site row is found and nothing
                    ' is inserted.
                    unicodeEncodeDataColumn(eam_history_dataset, "data_value", table_name)
                    site_ds = getSitesList(site_code)
                    ' The insert happens only when getSitesList returns at least one row. If it
                    ' returns no tables or Nothing, the exception is swallowed and the function
                    ' returns False.
                    If site_ds.Tables(0).Rows.Count > 0 Then
                        site_dr = site_ds.Tables(0).Rows(0)
                        result = insertIntoDB("createEAMHistory", incoming_ds, return_dataset)
                        site_dr = Nothing
                    End If
                End If
            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo createEAMHistory")
            End Try
            Return result
        End Function

        'Purpose		: get EAM History by eam uuid and action type
        'Inputs		    : eam_UUID, action_type
        'Outputs	    : dataset
        'Error Codes	:
        '               : Version               : 3.0.3.33
        '               : Assembly Number       : 67
        '               : Modification History  :
        '   Date   Reason
        '2024.04.01 Add getEAMHistory 
        Public Function getEAMHistory(Optional ByVal eam_UUID As String = "", Optional ByVal action_type As String = "", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
            Dim param_name_list As String() = {"sConnectToken", "eam_UUID", "action_type", "count_only"}
            Dim param_value_list As String() = {_connectToken.GetSqlAuthenticationConnectionString, eam_UUID, action_type, convertCountOnly(count_only)}
            Dim return_ds As New DataSet()

            Try
                ' Unlike most getters here, exceptions go to the caller, so callers must handle
                ' them.
                return_ds = getList("getEAMHistory", param_name_list, param_value_list, row_count)
                ' data_value is decoded after loading to reverse the encoding applied in
                ' createEAMHistory. No table name is given, so the decoder chooses which table.
                unicodeDecodeDataColumn(return_ds, "data_value")
                Return return_ds
            Catch ex As Exception
                Throw ex
            End Try

        End Function

#Region "Unicode Conversion Routines"
        ''' <summary>
        '''   Encrypts dataset's string data that are to be stored in the data dictionary
        ''' </summary>
        ''' <param name="dataset_to_encrypt">Dataset that is going to be encrypted</param>
        ''' <param name="column_name">Column name of data to be encrypted</param>
        ''' <param name="table_name">Optional argument for the table within the dataset to take the data from</param>
        ''' <history>
        '''   13-Sep-06, Initial release
        ''' </history>
        Private Sub encryptDataColumn(ByRef dataset_to_encrypt As DataSet, ByVal column_name As String, Optional ByVal table_name As String = "")
            Dim o_original_dataset As DataSet
            o_original_dataset = dataset_to_encrypt
            ' The temp column is untyped, so it holds strings. The Base64 text from each row goes
            ' here.
            Dim temp_column_name As String = column_name & "_tmp"
            Try
                If isValidDataset(dataset_to_encrypt) = True Then
                    Dim dt As DataTable
                    If table_name = "" Then
                        dt = dataset_to_encrypt.Tables(0)
                    Else
                        If dataset_to_encrypt.Tables.Contains(table_name) = True Then
                            dt = dataset_to_encrypt.Tables(table_name)
                        Else
                            dt = dataset_to_encrypt.Tables(0)
                        End If
                    End If
                    If dt.Columns.Contains(column_name) Then
                        dt.Columns.Add(temp_column_name)

                        Dim converted_data As Byte() = Nothing
                        Dim clear_data As String

                        For Each row As DataRow In dt.Rows
                            Try
                                clear_data = CType(row.Item(column_name), String)
                            Catch ex As Exception
                                clear_data = Nothing
                            End Try
                            ' Rows that are DBNull, empty or fail the cast get no value, so after
                            ' the swap they become DBNull rather than keeping their text.
                            If clear_data IsNot Nothing AndAlso clear_data.Length > 0 Then
                                ' converted_data is reused across rows. A row is written only when
                                ' WriteEncodedXMLFile returns True, and a False result leaves that
                                ' row DBNull too.
                                If WriteEncodedXMLFile(clear_data, converted_data) = True Then
                                    row.Item(temp_column_name) = Convert.ToBase64String(converted_data)
                                End If
                            End If
                        Next
                        ' The source column is dropped only after all rows are processed, so the
                        ' rename below gives the encrypted column the original name.
                        dt.Columns.Remove(column_name)
                        dt.Columns.Item(temp_column_name).ColumnName = column_name
                    End If
                End If
            Catch ex As Exception
                ' This restores only the reference, so a partly swapped table stays as it is.
                dataset_to_encrypt = o_original_dataset
            End Try
        End Sub
        ''' <summary>
        '''   Unicode Encodes string data that are to be stored in the data dictionary
        ''' </summary>
        ''' <param name="dataset_to_encode">Dataset that is going to be unicode encoded</param>
        ''' <param name="column_name">Column name of string to be encoded</param>
        ''' <param name="table_name">Optional argument for the table within the dataset to take the data from</param>
        ''' <history>
        '''   23-Apr-07, Initial release
        ''' </history>
        Private Sub unicodeEncodeDataColumn(ByRef dataset_to_encode As DataSet, ByVal column_name As String, Optional ByVal table_name As String = "")
            Dim o_original_dataset As DataSet
            o_original_dataset = dataset_to_encode
            ' If the table already has a column named column_name & "_tmp", Columns.Add throws and
            ' the catch below takes over.
            Dim temp_column_name As String = column_name & "_tmp"
            Try
                If isValidDataset(dataset_to_encode) = True Then
                    Dim dt As DataTable
                    ' If no table name is given, or the named table does not exist, the first
                    ' table is used.
                    If table_name = "" Then
                        dt = dataset_to_encode.Tables(0)
                    Else
                        If dataset_to_encode.Tables.Contains(table_name) = True Then
                            dt = dataset_to_encode.Tables(table_name)
                        Else
                            dt = dataset_to_encode.Tables(0)
                        End If
                    End If
                    If dt.Columns.Contains(column_name) Then
                        ' This array is used only for its type. The temp column is typed as
                        ' Byte(), and its length of three does not matter.
                        Dim byteArray As Byte() = New Byte(2) {}

                        ' The new column is appended at the end of the table. After the swap
                        ' below, the encoded column keeps its name but not its position.
                        dt.Columns.Add(temp_column_name, byteArray.GetType())

                        'prepend abitary string mark that we would use to check for existence of unicode encoding
                        For Each row As DataRow In dt.Rows
                            ' Rows holding DBNull get no bytes and stay DBNull after the swap. An
                            ' empty string still gets the marker and is encoded.
                            If Not row.Item(column_name) Is DBNull.Value Then
                                Dim prependedString As String = "@<('." + "'<)@" + row.Item(column_name).ToString
                                ' UnicodeEncoding is UTF-16 little-endian, two bytes per
                                ' character. For example, a value of "AB" with the eight-character
                                ' marker gives 20 bytes.
                                row.Item(temp_column_name) = (New UnicodeEncoding).GetBytes(prependedString)
                            End If
                        Next

                        ' The source column is removed only after every row is filled, so the
                        ' rename below gives the encoded data the original name.
                        dt.Columns.Remove(column_name)
                        dt.Columns.Item(temp_column_name).ColumnName = column_name
                    End If
                End If
            Catch ex As Exception
                ' This reassigns the same reference, so table changes made before the failure are
                ' not undone.
                dataset_to_encode = o_original_dataset
            End Try
        End Sub

#End Region

        'Purpose		: creates an entry into eac_task_queue
        'Inputs		    : new_entry_dataset, (optional):return_dataset, (optional):site_code
        'Outputs	    : true/false
        'Error Codes	:
        '               : Version               : 3.0.3.33
        '               : Assembly Number       : 67
        '               : Modification History  :
        '   Date   Reason
        '2024.04.01 Add function createEACTaskQueue
        Public Function createEACTaskQueue(ByRef new_entry_dataset As DataSet, Optional ByRef return_dataset As DataSet = Nothing, Optional site_code As String = "") As Boolean
            Dim result As Boolean = False
            Dim incoming_ds As DataSet = new_entry_dataset
            Dim table_name As String = "q_belmemex_eac_task_queue"
            Dim site_ds As DataSet
            Dim site_dr As DataRow

            Try
                If isValidDatatable(incoming_ds, table_name) = True Then
                    site_ds = getSitesList(site_code)
                    If site_ds.Tables(0).Rows.Count > 0 Then
                        ' Encoding runs only after a site row is found, so the caller's dataset
                        ' stays unchanged when nothing is inserted. With no table name given, the
                        ' encoder works on Tables(0), which need not be q_belmemex_eac_task_queue.
                        unicodeEncodeDataColumn(new_entry_dataset, "data_value")
                        site_dr = site_ds.Tables(0).Rows(0)
                        result = insertIntoDB("createEACTaskQueue", incoming_ds, return_dataset)
                        site_dr = Nothing
                    End If
                End If
            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo createEACTaskQueue")
            End Try
            Return result
        End Function

        'Purpose		: transfer eac task queue to local server
        'Inputs		    : incoming_dataset 
        'Outputs	    : boolean 
        'Error Codes	:
        '               : Version               : 3.0.3.33
        '               : Assembly Number       : 67
        '               : Modification History  :
        '   Date   Reason
        '2024.04.04 Add transferEACTaskQueue 
        Public Function transferEACTaskQueue(ByRef incoming_dataset As DataSet, Optional ByVal is_assign_update_info As Boolean = True) As Boolean
            Dim success As Boolean = False
            Dim incoming_ds As DataSet = incoming_dataset
            Dim table_name As String = "q_belmemex_eac_task_queue"
            Try
                If isValidDataTable(incoming_ds, table_name) Then
                    ' The dataset name is set before encoding and insert. It changes the caller's
                    ' dataset, because incoming_ds refers to the same object.
                    incoming_ds.DataSetName = "transfer_eac_task_queue"
                    ' data_value is stored as UTF-16 bytes with the marker prefix, so readers must
                    ' decode it before use.
                    unicodeEncodeDataColumn(incoming_ds, "data_value")
                    ' In local mode the licensing serial number goes to insertIntoDB, so
                    ' _licensing must be set before this runs. Otherwise those arguments are left
                    ' to insertIntoDB's defaults.
                    If Me.isLocal Then
                        success = insertIntoDB("transferEACTaskQueue", incoming_ds, Nothing, "", _licensing.SerialNumber, is_assign_update_info)
                    Else
                        success = insertIntoDB("transferEACTaskQueue", incoming_ds, Nothing, , , is_assign_update_info)
                    End If
                End If
            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo transferEACTaskQueue")
            End Try
            Return success
        End Function

        'Purpose		: returns eac_ip_whitelist dataset
        'Inputs		    : eac_UUID, structure_only, count_only, row_count
        'Outputs	    : dataset
        'Error Codes	: 
        '               : Version               : 3.0.3.33
        '               : Assembly Number       : 68
        '               : Modification History  :
        '   Date   Reason
        '2024.07.16 Original Code
        Public Function getEACIPWhitelist(Optional ByVal eac_UUID As String = "", Optional ByVal structure_only As Boolean = False, Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
            Dim return_dataset As DataSet = Nothing
            Dim param_name_list As String() = {"sConnectToken", "eac_uuid", "structure_only", "count_only"}
            ' structure_only reuses convertCountOnly for its Boolean-to-string form.
            Dim param_value_list As String() = {_connectToken.GetSqlAuthenticationConnectionString, eac_UUID, convertCountOnly(structure_only), convertCountOnly(count_only)}

            Try
                'Purpose is for list popup, so using following function
                return_dataset = getList("getEACIPWhitelist", param_name_list, param_value_list, row_count)
            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 20588")
            End Try

            Return return_dataset
        End Function

        'Purpose		: remove eac ip whitelist
        'Inputs		    : incoming_datatset
        'Outputs	    : boolean
        'Error Codes	: 
        '               : Version               : 3.0.3.33
        '               : Assembly Number       : 68
        '               : Modification History  :
        '   Date   Reason
        '2024.07.16 Original Code
        Public Function removeEACIPWhitelist(ByVal incoming_dataset As DataSet) As Boolean
            Try
                ' Assigning to the function name sets the return value. The catch returns False
                ' after showing the error.
                removeEACIPWhitelist = removeFromDB("removeEACIPWhitelist", incoming_dataset)
            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 20613")
                Return False
            End Try
        End Function

        'Purpose		: edit eac ip whitelist
        'Inputs		    : eac_ip_whitelist_dataset, selected_site 
        'Outputs	    : boolean 
        'Error Codes	:
        '               : Version               : 3.0.3.33
        '               : Assembly Number       : 68
        '               : Modification History  :
        '   Date   Reason
        '2024.07.16 Add editEACIPWhitelist
        Public Function editEACIPWhitelist(ByVal eac_ip_whitelist_dataset As DataSet, Optional ByVal selected_site As String = "") As Boolean
            Dim success As Boolean = False
            Dim filtered_dataset As DataSet = eac_ip_whitelist_dataset.GetChanges(DataRowState.Modified)

            Try
                ' The return value of updateDB is not read. success becomes True whenever updateDB
                ' raises no exception.
                updateDB("editEACIPWhitelist", filtered_dataset, False, False, selected_site, True)
                success = True
            Catch ex As Exception
                success = False
            End Try
            Return success
        End Function

        'Purpose		: creates a new eac_ip_whitelist 
        'Inputs		    : incoming_dataSet, Optional return_dataset, Optional r_stat_type_code 
        'Outputs	    : true/false 
        'Error Codes	:
        '               : Version               : 3.0.3.33
        '               : Assembly Number       : 68
        '               : Modification History  :
        '   Date   Reason
        '2024.07.16 Modify createEACIP Whitelist to use journaling 
        Public Function createEACIPWhitelist(ByRef incoming_dataSet As DataSet, Optional ByRef return_dataset As DataSet = Nothing, Optional ByVal r_stat_type_code As Integer = 1) As Boolean
            Dim success As Boolean = False

            Try
                ' The three empty slots leave insertIntoDB's defaults in place, and
                ' r_stat_type_code goes in the seventh position. Without the blanks it would bind
                ' to a different parameter. Any failure returns False with no message.
                success = insertIntoDB("createEACIPWhitelist", incoming_dataSet, return_dataset, , , , r_stat_type_code)
            Catch ex As Exception
                success = False
            End Try
            Return success
        End Function
#Region "Channel Tech Summary by type pdo"
        'Purpose	: builds the summary of belmemex_channel_tech(s) on a belmemex_as_type
        'Inputs		: as_db_site      As String
        '           : as_db_id        As String
        '           : as_type_code    As String
        '           : show_all_tests  As Boolean (defaults to false)
        '           : (optional) belmemex_as_sect_id   As String
        '           : (optional) belmemex_tech_id      As String
        'Outputs	: dataset
        'Error Codes	:
        '               : Version               : 3.0.3.33
        '               : Assembly Number       : 69
        '               : Modification History  :
        '   Date   Reason
        '2024.10.17 Original code
        '   
        Public Function getBelmeMexChannelTechSummaryByAssetTypeList(ByVal as_db_site As String, _
                                                                 ByVal as_db_id As String, _
                                                                 ByVal as_type_code As String, _
                                                                 Optional ByVal show_all_tests As Boolean = False, _
                                                                 Optional ByVal belmemex_as_sect_id As String = "", _
                                                                 Optional ByVal belmemex_tech_id As String = "", _
                                                                 Optional ByVal count_only As Boolean = False, _
                                                                 Optional ByRef row_count As String = "") As DataSet
            Try
                Dim param_name_list As String() = {"sConnectToken", "as_db_site", "as_db_id", "as_type_code", "show_all_tests", "belmemex_as_sect_id", "belmemex_tech_id", "count_only"}
                ' show_all_tests goes through convertCountOnly for its string form. The order of
                ' values must match param_name_list.
                Dim param_value_list As String() = {_connectToken.GetSqlAuthenticationConnectionString, as_db_site, as_db_id, as_type_code, convertCountOnly(show_all_tests), belmemex_as_sect_id, belmemex_tech_id, convertCountOnly(count_only)}
                Return getList("getBelmeMexChannelTechSummaryByAssetTypeList", param_name_list, param_value_list, row_count)
            Catch ex As Exception
                ' Exceptions go to the caller instead of returning Nothing.
                Throw ex
            End Try
        End Function
        '-- Overload for backward compatability with PDLSQL v2.8.2.9
        Public Function getBelmeMexChannelTechSummaryByAssetTypeList(ByVal belmemex_as_type_id As String, _
                                                                 Optional ByVal show_all_tests As Boolean = False, _
                                                                 Optional ByVal belmemex_as_sect_id As String = "", _
                                                                 Optional ByVal belmemex_tech_id As String = "", _
                                                                 Optional ByVal count_only As Boolean = False, _
                                                                 Optional ByRef row_count As String = "") As DataSet
            Try
                ' This overload sends belmemex_as_type_id in place of as_db_site, as_db_id and
                ' as_type_code, under the same request name.
                Dim param_name_list As String() = {"sConnectToken", "belmemex_as_type_id", "show_all_tests", "belmemex_as_sect_id", "belmemex_tech_id", "count_only"}
                Dim param_value_list As String() = {_connectToken.GetSqlAuthenticationConnectionString, belmemex_as_type_id, convertCountOnly(show_all_tests), belmemex_as_sect_id, belmemex_tech_id, convertCountOnly(count_only)}
                ' Assigning to the function name sets the result. An exception goes to the caller.
                getBelmeMexChannelTechSummaryByAssetTypeList = getList("getBelmeMexChannelTechSummaryByAssetTypeList", param_name_list, param_value_list, row_count)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

#End Region

#Region " Charting Setup "

        'Purpose		: Gets the channel messages related data for all channels on an asset
        'Inputs		    : segment_uuid
        '               : count_only
        'Outputs	    : dataset
        'Error Codes	: 
        '               : Version               : 3.2.14
        '               : Assembly Number       : 31
        '               : Modification History  :
        '   Date    Reason
        ' 2024.12.02 Added getChannelTestSetupDatasetBySegment.
        Public Function getChannelTestSetupDatasetBySegment(ByVal segment_uuid As String, Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
            Try
                Dim param_name_list As String() = {"sConnectToken", "segment_uuid", "count_only"}
                Dim param_value_list As String() = {_connectToken.GetSqlAuthenticationConnectionString, segment_uuid, convertCountOnly(count_only)}

                ' The result goes through processGetObjectRequest, not getList, and the parameter
                ' sent is named segment_uuid.
                Dim return_ds As DataSet = processGetObjectRequest("getChannelTestSetupDatasetByChannel", param_name_list, param_value_list, row_count)
                ' Only data_value in q_belmemex_channel_messages is decoded. Other tables are
                ' returned as stored.
                unicodeDecodeDataColumn(return_ds, "data_value", "q_belmemex_channel_messages")

                Return return_ds
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        'Purpose		: Gets the channel messages related data for all channels on an asset
        'Inputs		    : Channel_uuid
        '               : count_only
        'Outputs	    : dataset
        'Error Codes	: 
        '               : Version               : 2.8.2
        '               : Assembly Number       : 5
        '               : Modification History  :
        '   Date    Reason
        ' 2015.01.27 Original Code
        Public Function getChannelTestSetupDatasetByChannel(ByVal channel_uuid As String, Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
            Try
                Dim param_name_list As String() = {"sConnectToken", "channel_uuid", "count_only"}
                Dim param_value_list As String() = {_connectToken.GetSqlAuthenticationConnectionString, channel_uuid, convertCountOnly(count_only)}

                ' Exceptions go to the caller, unlike getChannelTestSetupNumDataByChannel, which
                ' returns Nothing.
                Return processGetObjectRequest("getChannelTestSetupDatasetByChannel", param_name_list, param_value_list, row_count)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        'Purpose		: Gets the channel messages related data for all channels on an asset
        'Inputs		    : Channel_uuid
        '               : ts_nc_id_list
        '               : count_only
        'Outputs	    : dataset
        'Error Codes	: 
        '               : Version               : 3.1.0.2
        '               : Assembly Number       : 6
        '               : Modification History  :
        '   Date    Reason
        ' 2019.04.03 Gets all the data related to one test setup in one dataset.
        Public Function getChannelTestSetupNumDataByChannel(ByVal channel_uuid As String, Optional ByVal ts_nc_id_list As String = "", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
            Dim return_dataset As DataSet = Nothing
            Try
                Dim param_name_list As String() = {"sConnectToken", "channel_uuid", "ts_nc_id_list", "count_only"}
                Dim param_value_list As String() = {_connectToken.GetSqlAuthenticationConnectionString, channel_uuid, ts_nc_id_list, convertCountOnly(count_only)}

                ' The request name differs from the method name, but the parameter sent is still
                ' channel_uuid.
                return_dataset = getList("getChannelTestSetupNumDataByAsset", param_name_list, param_value_list, row_count)
            Catch ex As Exception
                ' Any failure gives Nothing with no message, so callers must check for Nothing.
                Return Nothing
            End Try
            Return return_dataset
        End Function


        'Purpose		: gets all development test setup related data associated with a test setup
        'Inputs		    : eam_uuid 
        '               : count_only
        'Outputs	    : dataset
        'Error Codes	:
        '               : Version                  : 2.2.8.1
        '               : Assembly Number          : 366
        '               : Modification History     :
        '   Date   Reason
        ' 2008.04.10 Original Code
        ' 2008.09.05 Made package specific
        ' 09/26/2008 removed ts_nc_id_list so xml data is everything for getChannelTestSetupNumDataxml
        ' 2015.05.26 Added count_only
        Public Function getSCMTestSetupForEAM(ByVal eam_uuid As String, Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
            Try
                Dim param_name_list As String() = {"sConnectToken", "eam_uuid", "count_only"}
                Dim param_value_list As String() = {_connectToken.GetSqlAuthenticationConnectionString, eam_uuid, convertCountOnly(count_only)}

                ' Exceptions go to the caller, and row_count is filled by processGetObjectRequest.
                Return processGetObjectRequest("getSCMTestSetupForEAM", param_name_list, param_value_list, row_count)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        'Purpose		: gets all development channel related test setup related data associated with a test setup
        'Inputs		    : channel_uuid 
        '               : belmemex_as_nc_type_id_list
        '               : count_only
        'Outputs	    : dataset
        'Error Codes	:
        '               : Version                  : 2.8.3.4
        '               : Assembly Number          : 336
        '               : Modification History     :
        '   Date   Reason
        ' 2015.02.27 Initial Code written
        ' 2015.05.18 Added option to get data by channel
        ' 2015.05.18 added count_only and ts_nc_id_list
        ' 2022.02.08 Rename from getDevelopmentChannelTestSetupForEAM to getChannelTestSetupForEAMByChannel
        Public Function getChannelTestSetupForEAMByChannel(ByVal channel_uuid As String, Optional ByVal belmemex_as_nc_type_id_list As String = "", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
            Try
                Dim param_name_list As String() = {"sConnectToken", "channel_uuid", "belmemex_as_nc_type_id_list", "count_only"}
                Dim param_value_list As String() = {_connectToken.GetSqlAuthenticationConnectionString, channel_uuid, belmemex_as_nc_type_id_list, convertCountOnly(count_only)}

                ' belmemex_as_nc_type_id_list is sent as one string. An empty string leaves any
                ' filtering to the request.
                Return processGetObjectRequest("getChannelTestSetupForEAMByChannel", param_name_list, param_value_list, row_count)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        'Purpose		: gets all development channel related test setup related data associated with a test setup
        'Inputs		    : channel_uuid 
        '               : belmemex_as_nc_type_id_list
        '               : count_only
        'Outputs	    : dataset
        'Error Codes	:
        '               : Version                  : 2.8.3.4
        '               : Assembly Number          : 336
        '               : Modification History     :
        '   Date   Reason
        ' 2015.02.27 Initial Code written
        ' 2015.05.18 Added option to get data by channel
        ' 2015.05.18 added count_only and ts_nc_id_list
        ' 2022.02.08 Rename from getSCMAndDevelopmentChannelTestSetupForEAM getSCMAndChannelTestSetupForEAMByChannel 
        Public Function getSCMAndChannelTestSetupForEAMByChannel(ByVal channel_uuid As String, Optional ByVal belmemex_as_nc_type_id_list As String = "", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
            Try
                Dim param_name_list As String() = {"sConnectToken", "channel_uuid", "belmemex_as_nc_type_id_list", "count_only"}
                Dim param_value_list As String() = {_connectToken.GetSqlAuthenticationConnectionString, channel_uuid, belmemex_as_nc_type_id_list, convertCountOnly(count_only)}

                ' This has the same parameters as getChannelTestSetupForEAMByChannel but a
                ' different request name.
                Return processGetObjectRequest("getSCMAndChannelTestSetupForEAMByChannel", param_name_list, param_value_list, row_count)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        'Purpose		: gets all development asset related test setup related data associated with an eam_uuid
        'Inputs		    : eam_uuid 
        '               : count_only
        'Outputs	    : dataset
        'Error Codes	:
        '               : Version               : 3.2.8
        '               : Assembly Number       : 58
        '               : Modification History  :
        '   Date   Reason
        ' 2015.02.27 Initial Code written
        ' 2015.05.18 Added option to get data by channel
        ' 2015.05.18 added count_only and ts_nc_id_list
        ' 2022.02.08 Rename from getSCMAndDevelopmentChannelTestSetupForEAM getSCMAndChannelTestSetupForEAMByChannel 
        ' 2018.10.08 Renamed getSCMAndChannelTestSetupForEAMByAsset to getSCMAndChannelTestSetupForEAMByAsset   
        ' 2025.03.26 Renaming to handle eam_types
        Public Function getSCMAndChannelTestSetupForEAMByEAM(ByVal eam_uuid As String, Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
            Try
                Dim param_name_list As String() = {"sConnectToken", "eam_uuid", "count_only"}
                Dim param_value_list As String() = {_connectToken.GetSqlAuthenticationConnectionString, eam_uuid, convertCountOnly(count_only)}

                ' This is keyed by eam_uuid, not channel_uuid. Exceptions go to the caller.
                Return processGetObjectRequest("getSCMAndChannelTestSetupForEAMByEAM", param_name_list, param_value_list, row_count)
            Catch ex As Exception
                Throw ex
            End Try
        End Function


        'Purpose		: gets all channel related test setup related data associated with a test setup
        'Inputs		    : asset_uuid 
        '               : belmemex_as_nc_type_id_list
        '               : count_only
        'Outputs	    : dataset
        'Error Codes	:
        '               : Version                  : 2.8.3.4
        '               : Assembly Number          : 336
        '               : Modification History     :
        '   Date   Reason
        ' 2015.02.27 Initial Code written
        ' 2015.05.18 Added option to get data by channel
        ' 2015.05.18 added count_only and ts_nc_id_list
        ' 2018.10.08 Renamed getDevelopmentChannelTestSetupForEAMByAsset to getChannelTestSetupForEAMByAsset  
        Public Function getChannelTestSetupForEAMByAsset(ByVal asset_uuid As String, Optional ByVal belmemex_as_nc_type_id_list As String = "", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
            Try
                Dim param_name_list As String() = {"sConnectToken", "asset_uuid", "belmemex_as_nc_type_id_list", "count_only"}
                Dim param_value_list As String() = {_connectToken.GetSqlAuthenticationConnectionString, asset_uuid, belmemex_as_nc_type_id_list, convertCountOnly(count_only)}

                ' This is keyed by asset_uuid, and the list filter is sent as one string.
                Return processGetObjectRequest("getChannelTestSetupForEAMByAsset", param_name_list, param_value_list, row_count)
            Catch ex As Exception
                Throw ex
            End Try
        End Function
#End Region

    End Class
End Namespace
