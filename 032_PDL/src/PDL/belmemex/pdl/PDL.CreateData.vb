' Builds and sends inserts for segments, agents, tests, SPA peaks and alarm registrations, user
' and asset records, probes, and site, site-type, site-database and enterprise records. Most
' methods prepare a DataSet and hand it to insertIntoDB with an operation name, an update-info
' flag, a status code and the target site. Preparation can mean renaming the first table, keeping
' only added or changed rows, encoding columns or filling defaults. Composite methods call the
' single-record ones in sequence: createTest splits the SPA tables off the test dataset and
' inserts them after the test. createSiteByAccountManager fills templates and inserts
' site-database, site and virtual-segment records in that order. createVirtualSegment skips
' insertIntoDB and sends its own XML request, either through the SOAP interface or directly
' through _PDS.
Imports belmemex.util
Imports System.Security.Cryptography
Imports System.Diagnostics.Eventing
Imports PDL.belmemex.data_access
Imports PDL.belmemex.pdl.work_requests
Imports PDL.belmemex.pdo

Namespace PDL.belmemex.pdl
Partial Public Class PDL
    Implements System.ICloneable
    'These member variables required by all classes

    'Table Name any changes here must be changed in the PDA insert function

#Region "Create Data"

    ''' <summary>
    ''' Create Segment in local database
    ''' </summary>
    ''' <param name="segment_dataset"></param>
    ''' <param name="return_dataset"></param>
    ''' <param name="selected_site"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function createSegment(ByRef segment_dataset As DataSet, Optional ByRef return_dataset As DataSet = Nothing, Optional ByVal selected_site As String = "") As Boolean
        ' result stays False unless insertIntoDB runs and returns True; any exception, such as a
        ' missing column in the config table, also ends in False.
        Dim result As Boolean = False
        Try
            'Fix for MYSQL failing on WR with Longblob exception.
            'we need to convert into base64
            If segment_dataset.Tables.Contains("q_belmemex_sg_rt_configs_tmp") Then
                If segment_dataset.Tables("q_belmemex_sg_rt_configs_tmp").Rows.Count > 0 Then
                    ' Only row 0 of q_belmemex_sg_rt_configs_tmp is examined. A non-empty
                    ' user_tag_ident keeps the row and fills its data_value, while a null or empty
                    ' one removes the row before insertIntoDB sees the dataset.
                    If Not segment_dataset.Tables("q_belmemex_sg_rt_configs_tmp").Rows(0)("user_tag_ident") Is DBNull.Value Then
                        If Not segment_dataset.Tables("q_belmemex_sg_rt_configs_tmp").Rows(0)("user_tag_ident") = "" Then
                            If segment_dataset.Tables.Contains("segment_rt_dv") Then
                                If segment_dataset.Tables("q_belmemex_sg_rt_configs_tmp").Rows.Count > 0 Then
                                    Dim bytes() As Byte = Nothing
                                    ' segment_rt_dv is copied into its own DataSet so GetXml
                                    ' serializes only that table, under a root element named after
                                    ' the new DataSet.
                                    Dim dsTemplate As New DataSet("segment_rt_dv_template")
                                    dsTemplate.Tables.Add(segment_dataset.Tables("segment_rt_dv").Copy)
                                    dsTemplate.AcceptChanges()
                                    Dim xml_string As String = dsTemplate.GetXml()
                                    ' data_value is overwritten only when WriteEncodedXMLFile
                                    ' reports success; otherwise the row keeps whatever data_value
                                    ' it already had.
                                    If WriteEncodedXMLFile(xml_string, bytes) Then
                                        segment_dataset.Tables("q_belmemex_sg_rt_configs_tmp").Rows(0)("data_value") = bytes
                                    End If
                                End If
                            End If
                        Else
                            ' RemoveAt takes the row out of the collection rather than marking it
                            ' Deleted, and AcceptChanges then marks the table's remaining rows
                            ' Unchanged.
                            segment_dataset.Tables("q_belmemex_sg_rt_configs_tmp").Rows.RemoveAt(0)
                            segment_dataset.Tables("q_belmemex_sg_rt_configs_tmp").AcceptChanges()
                        End If
                    Else
                        segment_dataset.Tables("q_belmemex_sg_rt_configs_tmp").Rows.RemoveAt(0)
                        segment_dataset.Tables("q_belmemex_sg_rt_configs_tmp").AcceptChanges()
                    End If
                End If
            End If
            ' segment_rt_dv is dropped in every case, after any serialization above, so it is not
            ' passed on as a table of its own. Because segment_dataset is ByRef, the caller's
            ' dataset loses the table as well.
            If segment_dataset.Tables.Contains("segment_rt_dv") Then
                segment_dataset.Tables.Remove("segment_rt_dv")
                segment_dataset.AcceptChanges()
            End If
            ' The operation name is createSegment, with update info on and status code 1.
            result = Me.insertIntoDB("createSegment", segment_dataset, return_dataset, "", "", True, 1, selected_site)
        Catch ex As Exception
            result = False
        End Try
        Return result
    End Function

    ''' <summary>
    ''' GetChanges(Added) gives a separate DataSet holding only newly added rows, or Nothing when
    ''' there are none; the early return covers any result that isValidDataset rejects.
    ''' </summary>
    Public Function createAssetAA(ByRef asset_aa_dataset As DataSet, Optional ByVal selected_site As String = "") As Boolean
        Dim result As DataSet = asset_aa_dataset.GetChanges(DataRowState.Added)
        Dim createStatus As Boolean = False
        If Not isValidDataset(result) Then
            Return createStatus
        End If
        Try
            result.DataSetName = "createAssetAA"
            insertIntoDB("createAssetAA", result, Nothing, "", "", True, 1, selected_site)
            ' insertIntoDB's return value is not read, so True here means only that the call
            ' finished without throwing.
            createStatus = True
        Catch ex As Exception
            createStatus = False
        End Try
        Return createStatus
    End Function


    ''' <summary>
    ''' Create BelmeMex Agent in SQL or Local database
    ''' </summary>
    ''' <param name="incoming_dataset"></param>
    ''' <param name="return_keys_dataset"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function createBelmeMexAgent(ByRef incoming_dataset As DataSet,
                                    Optional ByRef return_keys_dataset As DataSet = Nothing,
                                    Optional ByVal is_imported_agent As Boolean = False,
                                    Optional ByVal selected_site As String = "",
                                    Optional ByVal r_stat_type_code As Integer = 1) As Boolean

        ' Set only by one of the insertIntoDB calls below; an exception in the encoding loop or
        ' the insert makes it False.
        Dim result As Boolean

        'create strong password
        Try
            ' Every row of the first table is rewritten in place: password and, when the column
            ' exists, data_value are run through WriteEncodedXMLFile and stored as Base64 text of
            ' the resulting bytes.
            For Each row As DataRow In incoming_dataset.Tables(0).Rows
                If Not row("password") Is DBNull.Value Then
                    Dim bytes() As Byte = Nothing
                    Dim pwd As String = row("password")
                    WriteEncodedXMLFile(pwd, bytes)
                    row("password") = pwd
                    ' If WriteEncodedXMLFile leaves bytes as Nothing, Convert.ToBase64String
                    ' throws ArgumentNullException and the Catch below turns that into False.
                    row("password") = Convert.ToBase64String(bytes)
                Else
                    ' A null password becomes an empty string, so no row reaches the insert with
                    ' DBNull in that column.
                    row("password") = ""
                End If
                If incoming_dataset.Tables(0).Columns.Contains("data_value") Then
                    ' A null data_value is left as DBNull and is not encoded.
                    If Not row("data_value") Is DBNull.Value Then
                        Dim bytes() As Byte = Nothing
                        Dim xml_string As String = row("data_value")
                        WriteEncodedXMLFile(xml_string, bytes)
                        row("data_value") = xml_string
                        row("data_value") = Convert.ToBase64String(bytes)
                    End If
                End If
            Next
            If is_imported_agent = True Then
                'strip uuid if it's all zeros
                Dim Rows() As DataRow = incoming_dataset.Tables("belmemex_agent").Select("agent_uuid='" & Guid.Empty.ToString & "'")
                If Rows.Length > 0 Then incoming_dataset.Tables("belmemex_agent").Rows.Remove(Rows(0))
                ' Imported agents use insert_import_belmemex_agent and all others
                ' insert_belmemex_agent; both forward r_stat_type_code and request update info.
                result = insertIntoDB("insert_import_belmemex_agent", incoming_dataset, return_keys_dataset, "", "", True, r_stat_type_code, selected_site)
            Else
                result = insertIntoDB("insert_belmemex_agent", incoming_dataset, return_keys_dataset, "", "", True, r_stat_type_code, selected_site)
            End If
        Catch ex As Exception
            ' Debug.DisplayError receives the exception and a fixed tag before the method returns
            ' False.
            Debug.DisplayError(ex, "Error pdo 11850")
            result = False
        End Try
        Return result

    End Function

    ''' <summary>
    ''' This routine creates an SPA Alarm Reg in SQL or Local DB
    ''' </summary>
    ''' <param name="incoming_dataset"></param>
    ''' <param name="return_keys_dataset"></param>
    ''' <param name="update_gmt_last_updated"></param>
    ''' <param name="selected_site"></param>
    ''' <remarks></remarks>
    Public Sub createSpaAlarmReg(ByRef incoming_dataset As DataSet, Optional ByRef return_keys_dataset As DataSet = Nothing,
                            Optional ByVal update_gmt_last_updated As Boolean = True,
                            Optional ByVal selected_site As String = "")
        ' DataSetName is set to the same string as the operation name. The insert's result is
        ' discarded, so a False from insertIntoDB is not reported to the caller.
        incoming_dataset.DataSetName = "insert_spa_alarm_reg"
        insertIntoDB("insert_spa_alarm_reg", incoming_dataset, return_keys_dataset, "", "", update_gmt_last_updated, 1, selected_site)
    End Sub

    ''' <summary>
    ''' This routine creates an SPA Peak in SQL or Local DB
    ''' </summary>
    ''' <param name="incoming_dataset"></param>
    ''' <param name="return_keys_dataset"></param>
    ''' <param name="assign_update_info"></param>
    ''' <param name="selected_site"></param>
    ''' <remarks></remarks>
    Public Sub createSpaPeak(ByRef incoming_dataset As DataSet,
                            Optional ByRef return_keys_dataset As DataSet = Nothing,
                            Optional ByVal assign_update_info As Boolean = True,
                            Optional ByVal selected_site As String = "")
        ' Follows the same steps as createSpaAlarmReg, forwarding assign_update_info as the
        ' update-info flag.
        incoming_dataset.DataSetName = "insert_spa_peak"
        insertIntoDB("insert_spa_peak", incoming_dataset, return_keys_dataset, "", "", assign_update_info, 1, selected_site)
    End Sub

    ''' <summary>
    ''' This function wraps creating spa reg and peak into one transaction
    ''' </summary>
    ''' <param name="spa_peak_dataset"></param>
    ''' <param name="spa_alarm_reg_dataset"></param>
    ''' <param name="selected_site"></param>
    ''' <remarks></remarks>
    Public Sub createSpaPeakandSpaAlarmReg(ByRef spa_peak_dataset As DataSet, ByRef spa_alarm_reg_dataset As DataSet, Optional ByVal selected_site As String = "", Optional ByRef return_keys_dataset As DataSet = Nothing)
        ' The alarm registration is inserted before the peak as two separate calls, so an
        ' exception in the first skips the second. Both receive the same return_keys_dataset
        ' variable and the default update-info flag of True.
        createSpaAlarmReg(spa_alarm_reg_dataset, return_keys_dataset, , selected_site)
        createSpaPeak(spa_peak_dataset, return_keys_dataset, , selected_site)
    End Sub

    ''' <summary>
    ''' This method is called by the sync client, you must use the correct table names
    ''' </summary>
    ''' <param name="peak_and_alarm_dataset"></param>
    ''' <remarks></remarks>

    Public Sub createSpaPeakandSpaAlarmReg(ByRef peak_and_alarm_dataset As DataSet)
        Dim spa_peak_tablename as String = "q_belmemex_spa_peak"                        'The special function in this method is the table name
        Dim spa_alarmreg_tablename As String = "q_belmemex_spa_alarm_reg"
        Dim spapeak_Dataset as New DataSet(spa_peak_tablename)                      'We must create a new dataset by passing the table name to the constructor
        Dim spaalarm_dataset As New DataSet(spa_alarmreg_tablename)                 'We must create a new dataset by passing the table name to the constructor

        ' Only tables whose names exactly match one of the two names are copied and all others are
        ' ignored; if a table is missing, its dataset stays empty. Copy carries each row's state,
        ' which AcceptChanges below then sets to Unchanged.
        For Each datatable As DataTable In peak_and_alarm_dataset.Tables
            If datatable.TableName = spa_peak_tablename Then
                spapeak_Dataset.Tables.Add(datatable.Copy)
            ElseIf datatable.TableName = spa_alarmreg_tablename Then
                spaalarm_dataset.Tables.Add(datatable.Copy)
            End If
        Next
        spapeak_Dataset.AcceptChanges()
        spaalarm_dataset.AcceptChanges()

        Dim selected_site As String = ""
        Dim return_keys_dataset As DataSet = Nothing

        ' Calls the four-argument overload with an empty site and no return keys.
        ' createSpaAlarmReg and createSpaPeak set each DataSetName again before inserting.
        createSpaPeakandSpaAlarmReg(spapeak_Dataset, spaalarm_dataset, selected_site, return_keys_dataset)

    End Sub


    ''' <summary>
    '''  This function overides the super function. PDL objects do not need to update
    '''  their parent object. Creates a test. All Tables in dataset must match existing
    '''  test primary keys unless the force_inset_all is set to true.
    ''' </summary>
    ''' <param name="incoming_dataset">Datatable containing records to insert.</param>
    ''' <param name="force_insert_all">If set to True all existing data records will be updated.</param>
    ''' <remarks></remarks>
    Public Sub createTest(ByRef incoming_dataset As DataSet,
                            Optional ByRef return_keys_dataset As DataSet = Nothing,
                            Optional ByVal force_insert_all As Boolean = False,
                            Optional ByVal convert_raw_data As Boolean = True,
                            Optional ByVal rstat_type_code As Integer = 1,
                            Optional ByVal update_gmt_last_updated As Boolean = True,
                            Optional ByVal selected_site As String = "")
        'sets a test event as pending and inserts data
        '1. Set pending inserts test event, rt_data and wr_stat records
        '2. Then update test event updates pending
        Dim row As DataRow
        Dim readings() As Single
        Dim asset_org_id As String = ""
        Dim asset_uuid As String = ""
        Dim gmt_event As String = ""
        Dim test_type_id As String = ""
        Dim belmemex_as_sect_id As String = ""
        Dim spa_alarm_reg_dataset As New DataSet
        Dim spa_peak_dataset As New DataSet

        ' The SPA alarm-registration and peak tables are moved into their own datasets before
        ' anything else. The test insert therefore does not carry them, and their row states
        ' survive the AcceptChanges that runs just before insert_test.
        If isValidDatatable(incoming_dataset, "q_belmemex_spa_alarm_reg") Then
            spa_alarm_reg_dataset.Tables.Add(incoming_dataset.Tables("q_belmemex_spa_alarm_reg").Copy)
            incoming_dataset.Tables.Remove("q_belmemex_spa_alarm_reg")
        End If

        If isValidDatatable(incoming_dataset, "q_belmemex_spa_peak") Then
            spa_peak_dataset.Tables.Add(incoming_dataset.Tables("q_belmemex_spa_peak").Copy)
            incoming_dataset.Tables.Remove("q_belmemex_spa_peak")
        End If

        If isValidDatatable(incoming_dataset, "belmemex_test_event") Then
            ' Only row 0 of belmemex_test_event supplies these keys. The assignments are outside
            ' the Try, so a null asset_org_site, gmt_event, test_type_id or belmemex_as_sect_id
            ' throws when cast to String.
            asset_org_id = incoming_dataset.Tables("belmemex_test_event").Rows(0)("asset_org_site")
            asset_uuid = incoming_dataset.Tables("belmemex_test_event").Rows(0)("asset_UUID").ToString
            gmt_event = incoming_dataset.Tables("belmemex_test_event").Rows(0)("gmt_event")
            test_type_id = incoming_dataset.Tables("belmemex_test_event").Rows(0)("test_type_id")
            belmemex_as_sect_id = incoming_dataset.Tables("belmemex_test_event").Rows(0)("belmemex_as_sect_id")
            Try
                ' A blank or whitespace eac_agent_uuid is stored as DBNull, and a null or blank
                ' lc_test_status defaults to 1. Errors in this block, such as a missing column,
                ' are ignored and processing continues.
                If incoming_dataset.Tables("belmemex_test_event").Rows(0)("eac_agent_uuid").ToString.Trim() = "" Then incoming_dataset.Tables("belmemex_test_event").Rows(0)("eac_agent_uuid") = DBNull.Value
                If incoming_dataset.Tables("belmemex_test_event").Rows(0)("lc_test_status") Is DBNull.Value Then
                    incoming_dataset.Tables("belmemex_test_event").Rows(0)("lc_test_status") = "1"        'If no test status, default to pending
                Else
                    If incoming_dataset.Tables("belmemex_test_event").Rows(0)("lc_test_status").ToString.Trim() = "" Then incoming_dataset.Tables("belmemex_test_event").Rows(0)("lc_test_status") = "1"
                End If
            Catch ex As Exception

            End Try

        End If

        Try
            ' Because incoming_dataset is ByRef, the caller's variable is replaced by the
            ' GetChanges copy, which holds only added, modified or deleted rows.
            If force_insert_all = False Then
                ' The defaults written above have already changed row 0 of belmemex_test_event, so
                ' GetChanges includes it. When nothing changed, GetChanges returns Nothing and the
                ' check below throws.
                incoming_dataset = incoming_dataset.GetChanges()
            End If

            'if dataset is not valid throw exception
            If Not isValidDataset(incoming_dataset) Then
                ' Raised inside the outer Try, whose Catch rethrows it to the caller.
                Throw New Exception("PDO::createTest - No data to save.")
            End If

            'This code fixes a lookup problem with fbt to set measurement source default to cascading if missing
            If incoming_dataset.Tables("belmemex_test_event").Columns.Contains("measurement_source") Then
                ' Only row 0 is checked; a null or empty measurement_source is set to 0.
                Dim set_default As Boolean = False
                If incoming_dataset.Tables("belmemex_test_event").Rows(0)("measurement_source") Is DBNull.Value Then
                    set_default = True
                ElseIf String.IsNullOrEmpty(incoming_dataset.Tables("belmemex_test_event").Rows(0)("measurement_source")) Then
                    set_default = True
                End If
                If set_default Then incoming_dataset.Tables("belmemex_test_event").Rows(0)("measurement_source") = "0"
            End If
            ' Make 32 bit float readings to 8 bit ieee binary
            If convert_raw_data And Not incoming_dataset.Tables("belmemex_sp_raw_data") Is Nothing Then
                ' Each non-null raw_data is read as a Single array. ClsUtil.IEEEtoBinary fills
                ' bytes from it, and the column then holds the Base64 text of those bytes.
                ' Tables(name) returns Nothing for a missing table, which is what the condition
                ' tests.
                For Each row In incoming_dataset.Tables("belmemex_sp_raw_data").Rows
                    If Not row("raw_data").GetType().ToString().ToLower() = "system.dbnull" Then
                        readings = row("raw_data")
                        Dim bytes() As Byte = Nothing
                        ClsUtil.IEEEtoBinary(readings, bytes)
                        Dim IEEE As String = Convert.ToBase64String(bytes)
                        row("raw_data") = IEEE
                    End If
                Next
            End If
            'remove bad data from table samples
            If incoming_dataset.Tables.Contains("belmemex_test_event_num_data") Then
                ' Select returns a separate array, so removing rows while looping over it does not
                ' disturb the loop. Rows.Remove drops each row outright instead of marking it
                ' Deleted.
                Dim Rows() As DataRow = incoming_dataset.Tables("belmemex_test_event_num_data").Select("data_value IS NULL")
                For Each bad_row As DataRow In Rows

                    incoming_dataset.Tables("belmemex_test_event_num_data").Rows.Remove(bad_row)

                Next
            End If

            'Adds missing column if needed
            If incoming_dataset.Tables.Contains("meas_event") Then
                If Not incoming_dataset.Tables("meas_event").Columns.Contains("test_type_id") Then
                    ' The added column is typed String. Every meas_event row gets the test_type_id
                    ' from the test event, or an empty string when there was no
                    ' belmemex_test_event.
                    incoming_dataset.Tables("meas_event").Columns.Add("test_type_id")
                End If
                For Each row In incoming_dataset.Tables("meas_event").Rows
                    row("test_type_id") = test_type_id
                Next
            End If
            If incoming_dataset.Tables.Contains("mevent_num_data") Then
                ' Unlike meas_event, mevent_num_data gets test_type_id only when it already has
                ' that column; no column is added here.
                If incoming_dataset.Tables("mevent_num_data").Columns.Contains("test_type_id") Then
                    For Each row In incoming_dataset.Tables("mevent_num_data").Rows
                        row("test_type_id") = test_type_id
                    Next
                End If
            End If


            Me.unicodeEncodeDataColumn(incoming_dataset, "data_value", "BelmeMex_test_event_channel_test_setup")

            incoming_dataset.DataSetName = "insert_test"   'this is the store procedure name we want to call
            ' AcceptChanges marks every remaining row Unchanged right before insert_test runs. The
            ' separated SPA datasets are distinct copies, so their row states are not affected.
            incoming_dataset.AcceptChanges()

            insertIntoDB("insert_test", incoming_dataset, return_keys_dataset, "", "", update_gmt_last_updated, rstat_type_code, selected_site)

            ' SPA records are handled only after the test insert has returned. With
            ' force_insert_all False, only their changed rows are kept.
            Try
                If force_insert_all = False Then
                    spa_alarm_reg_dataset = spa_alarm_reg_dataset.GetChanges()
                End If

                If isValidDatatable(spa_alarm_reg_dataset, "q_belmemex_spa_alarm_reg") Then
                    postTestChanges(spa_alarm_reg_dataset, False, update_gmt_last_updated, selected_site)
                End If
            Catch ex As Exception
                ' On any error the alarm registrations are posted again with the update-info flag
                ' forced to True, and the original exception is then rethrown, skipping the peak
                ' step. If this retry throws, its own exception propagates instead.
                postTestChanges(spa_alarm_reg_dataset, False, True, selected_site)
                Throw ex
            End Try

            Try
                If force_insert_all = False Then
                    spa_peak_dataset = spa_peak_dataset.GetChanges()
                End If

                If isValidDatatable(spa_peak_dataset, "q_belmemex_spa_peak") Then
                    ' Existing peaks are fetched for the test's asset, type and section, with
                    ' gmt_event passed twice. If none come back or spa_peak_dataset has any Added
                    ' row, the whole set goes through createSpaPeak; otherwise postTestChanges
                    ' sends the changes. For example, a new test whose peak rows are Added always
                    ' takes createSpaPeak.
                    Dim temp_dataset As DataSet = getBelmeMexSpaPeak(asset_org_id, asset_uuid, test_type_id, belmemex_as_sect_id, gmt_event, gmt_event, False, "", Nothing, False, "")
                    If isValidDatatable(temp_dataset, "q_belmemex_spa_peak") = False Or spa_peak_dataset.HasChanges(DataRowState.Added) Then
                        createSpaPeak(spa_peak_dataset, , , selected_site)
                    Else
                        postTestChanges(spa_peak_dataset, False, update_gmt_last_updated, selected_site)
                    End If
                End If
            Catch ex As Exception
                Throw ex
            End Try

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' This function insert a user Information record into the local or SQL SERVER database
    ''' </summary>
    ''' <param name="incoming_dataset"></param>
    ''' <param name="return_keys_dataset"></param>
    ''' <param name="selected_site"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function createUserAA(ByRef incoming_dataset As DataSet, ByRef return_keys_dataset As DataSet, Optional ByVal selected_site As String = "") As Boolean
        Dim result As Boolean = False
        ' Only Added rows are sent. A dataset holding only modified rows returns False without
        ' calling insertIntoDB, and any exception from the insert also gives False.
        Dim new_dataset As DataSet = incoming_dataset.GetChanges(DataRowState.Added)
        If Not isValidDataset(new_dataset) Then Return result

        Try
            new_dataset.DataSetName = "insert_user_aa"
            result = insertIntoDB("insert_user_aa", new_dataset, return_keys_dataset, "", "", True, 1, selected_site)
        Catch ex As Exception
            result = False
        End Try
        Return result
    End Function

    ''' <summary>
    ''' This function creates a record in the Probe table in the local db or SQL server db
    ''' </summary>
    ''' <param name="incoming_dataset"></param>
    ''' <param name="return_keys_dataset"></param>
    ''' <param name="selected_site"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function createProbe(ByRef incoming_dataset As DataSet, ByRef return_keys_dataset As DataSet, Optional ByVal selected_site As String = "") As Boolean
        Dim result As Boolean = False
        Dim new_dataset As DataSet = incoming_dataset.GetChanges(DataRowState.Added)
        If Not isValidDataset(new_dataset) Then Return result

        Try
            new_dataset.DataSetName = "insert_ref_belmemex_probe"
            ' The rename applies only to the GetChanges copy; the caller's dataset keeps its
            ' original table name.
            new_dataset.Tables(0).TableName = "ref_belmemex_probes"
            result = insertIntoDB("insert_ref_belmemex_probe", new_dataset, return_keys_dataset, "", "", True, 1, selected_site)
        Catch ex As Exception
            result = False
        End Try
        Return result
    End Function

    Public Sub createSiteType(ByRef incoming_dataset As DataSet,
                          Optional ByRef return_keys_dataset As DataSet = Nothing,
                          Optional ByVal selected_site As String = "")
        ' The caller's own dataset is renamed, since incoming_dataset is changed directly. Site
        ' types are always inserted with the update-info flag False.
        incoming_dataset.Tables(0).TableName = "site_type"
        incoming_dataset.DataSetName = "insert_site_type"
        insertIntoDB("insert_site_type", incoming_dataset, return_keys_dataset, "", "", False, 1, selected_site)
    End Sub


    Public Sub createSiteDatabase(ByRef incoming_dataset As DataSet,
                          Optional ByRef return_keys_dataset As DataSet = Nothing,
                          Optional ByVal assign_update_info As Boolean = True,
                          Optional ByVal selected_site As String = "")
        ' Same steps as createSiteType, except that assign_update_info is forwarded instead of a
        ' fixed False.
        incoming_dataset.Tables(0).TableName = "site_database"
        incoming_dataset.DataSetName = "insert_site_database"
        insertIntoDB("insert_site_database", incoming_dataset, return_keys_dataset, "", "", assign_update_info, 1, selected_site)
    End Sub

    Public Sub createEnterprise(ByRef incoming_dataset As DataSet,
                                Optional ByRef return_keys_dataset As DataSet = Nothing,
                                Optional ByVal assign_update_info As Boolean = True,
                                Optional ByVal selected_site As String = "")
        ' Both the first table and the DataSetName of the caller's dataset are renamed before
        ' insert_enterprise runs.
        incoming_dataset.Tables(0).TableName = "enterprise"
        incoming_dataset.DataSetName = "insert_enterprise"
        insertIntoDB("insert_enterprise", incoming_dataset, return_keys_dataset, "", "", assign_update_info, 1, selected_site)
    End Sub

    Public Sub createSite(ByRef incoming_dataset As DataSet,
                          Optional ByRef return_keys_dataset As DataSet = Nothing,
                          Optional ByVal assign_update_info As Boolean = True,
                          Optional ByVal selected_site As String = "",
                          Optional ByVal r_stat_type_code As Integer = 1)
        ' The Catch only rethrows, so callers see any exception from insertIntoDB.
        ' r_stat_type_code is forwarded as the status code.
        Try
            '//Note: site_code name is no longer a primary key, but still contains site_database name
            incoming_dataset.Tables(0).TableName = "site"
            incoming_dataset.DataSetName = "insert_site"
            insertIntoDB("insert_site", incoming_dataset, return_keys_dataset, "", "", assign_update_info, r_stat_type_code, selected_site)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Sub createSiteByAccountManager(ByVal site_name As String, Optional ByRef return_site_code As String = "", Optional ByRef return_site_id As Integer = 0, Optional ByRef site_code As String = "", Optional ByRef site_id As Integer = 0)
        Try

            Dim this_site_id As Integer
            Dim this_site_code As String

            ' A new id and code are generated unless both site_code and site_id are supplied;
            ' supplying only one is ignored. For example, site_code set with site_id 0 still gets
            ' a new Random_number id and a code from generateSiteCode.
            If site_code = "" Or site_id = 0 Then
                this_site_id = Random_number(2000000000)
                this_site_code = generateSiteCode(EnterpriseId, this_site_id)
            Else
                this_site_id = site_id
                this_site_code = site_code
            End If

            'Create Site Database records
            Dim dataRow As DataRow
            Dim gmt_last_updated As String
            Dim this_date As Date
            ' sg_uuid links the site-to-segment row to the virtual segment row below; every other
            ' uuid here is a fresh Guid.
            Dim sg_uuid As Guid = Guid.NewGuid()
            this_date = Now().ToUniversalTime   'NOTE USE UTC
            ' One timestamp is computed once and stamped on every record created by this method.
            gmt_last_updated = convertTestDateTimeStandardFormat(this_date, 0)
            Dim dsSiteDB As New DataSet
            dsSiteDB = getSiteDatabaseTemplate()

            ' Two site_database rows share the new site code, one with db_id 0 and one with db_id
            ' 1, and are passed on still in Added state.
            dataRow = dsSiteDB.Tables(0).NewRow

            dataRow("db_site") = this_site_code
            dataRow("db_id") = 0
            dataRow("user_tag_ident") = site_name
            dataRow("name") = "Customer Reference Database"
            dataRow("uuid") = Guid.NewGuid()
            dataRow("gmt_last_updated") = gmt_last_updated
            dataRow("last_upd_db_site") = this_site_code
            dataRow("last_upd_db_id") = 1
            dataRow("rstat_type_code") = 1
            dataRow("lc_IsPending") = 0
            dsSiteDB.Tables(0).Rows.Add(dataRow)

            dataRow = dsSiteDB.Tables(0).NewRow

            dataRow("db_site") = this_site_code
            dataRow("db_id") = 1
            dataRow("user_tag_ident") = site_name
            dataRow("name") = "Customer Database"
            dataRow("uuid") = Guid.NewGuid()
            dataRow("gmt_last_updated") = gmt_last_updated
            dataRow("last_upd_db_site") = this_site_code
            dataRow("last_upd_db_id") = 1
            dataRow("rstat_type_code") = 1
            dataRow("lc_IsPending") = 0
            dsSiteDB.Tables(0).Rows.Add(dataRow)

            ' Sent with the update-info flag False, while the rows already carry gmt_last_updated
            ' and last_upd_* values. selected_site is the caller's site_code argument, not
            ' this_site_code.
            createSiteDatabase(dsSiteDB, , False, site_code)


            'Create Site record
            Dim dsSite As New DataSet
            dsSite = getSiteTemplate()

            dataRow = dsSite.Tables("q_belmemex_site_tmp").NewRow

            dataRow("site_code") = this_site_code
            dataRow("enterprise_id") = EnterpriseId()
            dataRow("site_id") = this_site_id
            dataRow("st_db_site") = "0000000000000000"
            dataRow("st_db_id") = "2"
            dataRow("st_type_code") = "2"    'customer site
            dataRow("user_tag_ident") = site_name
            dataRow("name") = "Customer Database"
            dataRow("uuid") = Guid.NewGuid()
            ' lc_virtual_sg draws its own Random_number value, independent of site_id.
            dataRow("lc_virtual_sg") = Random_number(2000000000)
            dataRow("gmt_last_updated") = gmt_last_updated
            dataRow("last_upd_db_site") = this_site_code
            dataRow("last_upd_db_id") = 1
            dataRow("rstat_type_code") = 1
            dataRow("lc_IsPending") = 0
            dsSite.Tables("q_belmemex_site_tmp").Rows.Add(dataRow)

            ' The site row is marked Unchanged before createSite sends it, and createSite renames
            ' the first table to site.
            dsSite.AcceptChanges()

            createSite(dsSite, , False, site_code, 1)

            'Create Segment To Site record
            Dim dsSgToSite As New DataSet
            dsSgToSite = getSegmentTemplate()
            dataRow = dsSgToSite.Tables("q_belmemex_sg_on_site_tmp").NewRow
            dataRow("site_code") = this_site_code
            dataRow("segment_uuid") = sg_uuid.ToString()
            dataRow("gmt_last_updated") = gmt_last_updated
            dataRow("last_upd_db_site") = this_site_code
            dataRow("last_upd_db_id") = 1
            dataRow("rstat_type_code") = 1
            dataRow("lc_IsPending") = 0
            dsSgToSite.Tables("q_belmemex_sg_on_site_tmp").Rows.Add(dataRow)

            dataRow = dsSgToSite.Tables("q_belmemex_sg_tmp").NewRow
            dataRow("is_virtual") = "1"
            dataRow("segment_uuid") = sg_uuid.ToString()
            ' The segment's sg_db_site is _BELMEMEX_SITE, not the new site code.
            dataRow("sg_db_site") = _BELMEMEX_SITE
            dataRow("sg_db_id") = "0"
            dataRow("sg_type_code") = "1"
            dataRow("segment_group_yn") = "N"
            dataRow("user_tag_ident") = "Virtual Segment"
            dataRow("name") = "Virtual Segment"
            dataRow("gmt_last_updated") = gmt_last_updated
            dataRow("last_upd_db_site") = this_site_code
            dataRow("last_upd_db_id") = 1
            dataRow("rstat_type_code") = 1
            dataRow("lc_IsPending") = 0
            dsSgToSite.Tables("q_belmemex_sg_tmp").Rows.Add(dataRow)

            dsSgToSite.AcceptChanges()

            ' Sent through createVirtualSegment rather than insertIntoDB, with update info off and
            ' no return dataset requested.
            createVirtualSegment(dsSgToSite, this_site_code, , False)

            ' The output parameters are filled only when the caller left them at their defaults of
            ' an empty string and zero; any other value passed in is kept.
            If return_site_code = "" Then
                return_site_code = this_site_code
            End If
            If return_site_id = 0 Then
                return_site_id = this_site_id
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Sub createVirtualSegment(ByRef insert_dataset As DataSet, ByVal site_code As String, Optional ByRef return_dataset As DataSet = Nothing, Optional ByVal assign_update_info As Boolean = True)
        ' Parallel key and value arrays for the request header: the interface name and the SQL
        ' authentication connection string.
        Dim input_keys() As String = {"interface", "sConnectToken"}
        Dim input_values() As String = {"createVirtualSegment", _connectToken.GetSqlAuthenticationConnectionString()}
        Dim request_node As System.Xml.XmlDocument
        'Strips display_* columns to save storage on SyncDB SQL Server
        stripDisplayTimes(insert_dataset)
        'Add create update info
        If assign_update_info Then
            ' With a local DB, update info uses EnterpriseId and the license serial number;
            ' without one, it uses the given site_code with zero ids. The returned dataset
            ' replaces insert_dataset and, through ByRef, the caller's variable.
            If HasLocalDB() Then
                insert_dataset = ClsUtil.setLastUpdateSiteAndGMT(insert_dataset, EnterpriseId, _licensing.SerialNumber, Nothing)
            Else
                insert_dataset = ClsUtil.setLastUpdateSiteAndGMT(insert_dataset, 0, 0, site_code)
            End If
        End If
        'set lc_PendingValue
        If isFieldTesterLocal() Then
            ' Field-tester-local installs call setPending with 1 for the lc_ispending column.
            setPending(insert_dataset, 1, "lc_ispending")
        End If
        insert_dataset.DataSetName = "insert_virtual_segment"
        request_node = Me.buildInterfaceReqXML("belmemex_interface", "createVirtualSegment", input_keys, input_values)
        ' The dataset's XML data and its XML schema are added as separate nodes under
        ' createVirtualSegment_req.
        buildNode(request_node, "createVirtualSegment_req", "data", insert_dataset.GetXml)
        buildNode(request_node, "createVirtualSegment_req", "schema", insert_dataset.GetXmlSchema)
        Try
            Dim xmln As String
            ' Web-service connections go through the SOAP interface; otherwise _PDS is called
            ' directly. Either reply is reduced to its InnerXml for the checks below.
            If _connectToken.isWebServices Then
                xmln = _ISOAP.runSoapInterface("createVirtualSegment", request_node, "", _connectToken.GetSqlAuthenticationConnectionString()).InnerXml
            Else
                xmln = _PDS.createVirtualSegment(request_node).InnerXml
            End If
            ' Both status checks run on the reply before any return dataset is built.
            checkForWebServicesReturnValues(xmln)
            checkReturnStatus(xmln)
            ' A return dataset is built only when the caller passed a non-Nothing one, which is
            ' then replaced; the default of Nothing receives no result.
            If return_dataset Is Nothing = False Then
                return_dataset = Me.buildReturnDataset(xmln, Nothing)
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Sub


#End Region


End Class
End Namespace
