' Builds DataSets for channel, SCM, correction and message setup and for test event dates by
' running named queries and merging their result tables. Each method opens its own SqlConnection
' from the connection string and closes it in Finally. Most methods first look up a query's
' definition by name in level_2_qry_xml with General.getQueryInfoFromXML, which fills
' level_3_qry_xml, and then run the matching method on _clsDBEACQrys, _clsDBTest, _clsDBAsset or
' _clsDBMsgs. The ByAsset, ByEAM and ByChannel methods read one channel row to resolve missing
' UUIDs and write them into a parameter grid, then call getSCMAndChannelTestSetupForEAM, which
' calls getChannelTestSetupForEAMByChannel. getChannelSCMAndCorrectionsConfigDatasetByChannel
' chains in the same way through getChannelSCMConfigDatasetByChannel to
' getChannelDatasetByChannel, and each nested call opens a second connection while the caller's is
' still open. Parameter grids are String(,) whose rows hold a name, a value and a third field.
Imports System.Math

Imports System.Xml
Imports belmemex.util
Imports System.Data.SqlClient
Namespace PDL
Partial Public Class clsPDSProcess
    ''' <summary>
    ''' An exception from any step ends the sequence and is rethrown. row_count is left unchanged.
    ''' </summary>
    Protected Function getSCMCorrectionsTemplate(ByVal connection_string As String, ByVal incoming_params As String(,), ByVal level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet
        ' ds collects every table. scm_ds is scratch space that each query fills; it is cleared
        ' after its rows are merged into ds.
        Dim ds As New BelmemexDataset
        Dim scm_ds As New BelmemexDataset

        ' Every getQueryInfoFromXML call overwrites this, so each query has to run right after the
        ' lookup for its own name, or it reads the previous query's definition.
        Dim level_3_qry_xml As Object(,) = Nothing

        ' Created before Try so the Finally block has an object to close even if
        ' initializeConnection throws before the assignment.
        Dim conn As New SqlClient.SqlConnection()
        Try
            ' One-row grid: column 0 holds the name, column 1 the value and column 2 a third
            ' field. Here the row is structure_only = "1" with "1" in the third field.
            Dim num_data_params(0, 2) As String
            num_data_params(0, 0) = "structure_only"
            num_data_params(0, 1) = "1"
            num_data_params(0, 2) = "1"

            ' A single row whose three fields are all blank. It is passed as the only parameter
            ' row of the global correction query.
            Dim correction_params(0, 2) As String
            correction_params(0, 0) = ""
            correction_params(0, 1) = ""
            correction_params(0, 2) = ""

            conn = General.initializeConnection(connection_string)
            ' Fills level_3_qry_xml with the definition stored under this name, which the query
            ' call on the next line reads.
            Global.belmemex.util.General.getQueryInfoFromXML("q_belmemex_scm_info_on_eam", level_2_qry_xml, level_3_qry_xml)
            ' Gets the caller's incoming_params unchanged; the other two queries here get the
            ' grids built above.
            Me._clsDBEACQrys.q_belmemex_scm_info_on_eam(conn, incoming_params, level_3_qry_xml, scm_ds)
            ' Merge adds scm_ds's tables to ds by name. Clear then empties scm_ds's rows, so rows
            ' already copied are not merged a second time when scm_ds is merged after the next
            ' query.
            ds.Merge(scm_ds)
            scm_ds.Clear()

            Global.belmemex.util.General.getQueryInfoFromXML("q_belmemex_ref_belmemex_scm_global_correction_info", level_2_qry_xml, level_3_qry_xml)
            Me._clsDBEACQrys.q_belmemex_ref_belmemex_scm_global_correction_info(conn, correction_params, level_3_qry_xml, scm_ds)
            ds.Merge(scm_ds)
            scm_ds.Clear()

            Global.belmemex.util.General.getQueryInfoFromXML("q_belmemex_scm_correction_info", level_2_qry_xml, level_3_qry_xml)
            Me._clsDBEACQrys.q_belmemex_scm_correction_info(conn, num_data_params, level_3_qry_xml, scm_ds)
            ds.Merge(scm_ds)
            scm_ds.Clear()

        Catch ex As Exception
            ' Tags the exception with this method's name and rethrows it to the caller.
            ex.Source = "getSCMCorrectionsTemplate"
            Throw ex
        Finally
            ' Runs on success and on failure, so the connection is closed whichever query throws.
            conn.Close()
        End Try

        Return ds

    End Function

    ''' <summary>
    ''' Runs q_belmemex_channel with the definition stored as q_belmemex_channel_eam_info and
    ''' returns its tables. row_count receives that query method's return value.
    ''' </summary>
    Public Function getChannelEAMInfo(ByVal connection_string As String, ByVal incoming_params As String(,), ByRef level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet
        Dim ds As New DataSet
        Dim level_3_qry_xml As Object(,) = Nothing

        Dim conn As New SqlClient.SqlConnection()
        Try
            conn = Global.belmemex.util.General.initializeConnection(connection_string)

            Global.belmemex.util.General.getQueryInfoFromXML("q_belmemex_channel_eam_info", level_2_qry_xml, level_3_qry_xml)
            row_count = Me._clsDBEACQrys.q_belmemex_channel(conn, incoming_params, level_3_qry_xml, ds)

            ' Returning inside Try still runs Finally, so the connection is closed before the
            ' caller gets ds.
            Return ds
        Catch ex As Exception
            ex.Source = "getChannelEAMInfo"
            Throw ex
        Finally
            conn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Resolves the channel's EAM UUID and then gathers, for that EAM, SCM correction info,
    ''' correction setup config and list values, the EAM list and filter values and the default
    ''' measurement locations. It adds getChannelSCMConfigDatasetByChannel's full result and returns
    ''' it all as one DataSet.
    ''' </summary>
    Public Function getChannelSCMAndCorrectionsConfigDatasetByChannel(ByVal connection_string As String, ByVal incoming_params As String(,), ByRef level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet
        Dim ds_temp As New DataSet
        Dim ds As New DataSet

        Dim level_3_qry_xml As Object(,) = Nothing
        Dim conn As New SqlClient.SqlConnection()

        ' Built from the caller's grid with the eam_uuid name. Row 0 is overwritten below, so the
        ' grid has to have at least one row.
        Dim scm_params(,) As String = changeParams(incoming_params, {"eam_uuid"})

        Dim incoming_eam_uuid As String
        ' Keeps Guid.Empty's text when the channel lookup returns no rows, and that text is then
        ' sent as the eam_uuid value.
        incoming_eam_uuid = Guid.Empty.ToString

        Try
            conn = General.initializeConnection(connection_string)

            General.getQueryInfoFromXML("q_belmemex_channel_eam_info", level_2_qry_xml, level_3_qry_xml)
            ' Only the first row is read. Tables(0) has to exist or the next line throws.
            row_count = _clsDBEACQrys.q_belmemex_channel(conn, incoming_params, level_3_qry_xml, ds_temp)
            If ds_temp.Tables(0).Rows.Count > 0 Then
                ' ToString turns a DB null into an empty string, so a channel row without an EAM
                ' sends an empty value rather than Guid.Empty's text.
                incoming_eam_uuid = ds_temp.Tables(0).Rows(0).Item("eam_UUID").ToString
            End If

            ' Replaces whatever changeParams put in row 0 with the resolved EAM UUID and sets the
            ' third field to "1".
            scm_params(0, 0) = "eam_uuid"
            scm_params(0, 1) = incoming_eam_uuid
            scm_params(0, 2) = "1"

            General.getQueryInfoFromXML("q_belmemex_scm_correction_info", level_2_qry_xml, level_3_qry_xml)
            ' row_count now holds this query's result in place of the channel lookup's. The nested
            ' call at the end overwrites it again, so the caller sees the count from the SCM num
            ' data config query.
            row_count = _clsDBEACQrys.q_belmemex_scm_correction_info(conn, scm_params, level_3_qry_xml, ds)

            ds_temp = New DataSet

            General.getQueryInfoFromXML("q_belmemex_scm_corrections_setup_config", level_2_qry_xml, level_3_qry_xml)
            ' Gets an empty parameter array and writes its tables straight into ds.
            _clsDBEACQrys.q_belmemex_scm_corrections_setup_config(conn, {}, level_3_qry_xml, ds)
            ds.Merge(ds_temp)

            ds_temp = New DataSet
            General.getQueryInfoFromXML("q_belmemex_scm_corrections_setup_list_values", level_2_qry_xml, level_3_qry_xml)
            _clsDBEACQrys.q_belmemex_scm_corrections_setup_list_values(conn, {}, level_3_qry_xml, ds)
            ds.Merge(ds_temp)

            ds_temp = New DataSet
            General.getQueryInfoFromXML("q_belmemex_eam_list", level_2_qry_xml, level_3_qry_xml)
            ' The EAM list and filter value queries both receive scm_params, which carries the
            ' resolved EAM UUID.
            _clsDBEACQrys.q_belmemex_eam_list(conn, scm_params, level_3_qry_xml, ds)
            ds.Merge(ds_temp)

            ds_temp = New DataSet
            General.getQueryInfoFromXML("q_belmemex_ref_belmemex_eam_filter_values", level_2_qry_xml, level_3_qry_xml)
            _clsDBEACQrys.q_belmemex_ref_belmemex_eam_filter_values(conn, scm_params, level_3_qry_xml, ds)
            ds.Merge(ds_temp)

            ds_temp = New DataSet
            General.getQueryInfoFromXML("q_belmemex_channel_default_measurement_locations", level_2_qry_xml, level_3_qry_xml)
            ' This query fills ds_temp, and its tables are then merged into ds.
            _clsDBEACQrys.q_belmemex_channel_default_measurement_locations(conn, {}, level_3_qry_xml, ds_temp)
            ds.Merge(ds_temp)


            ' Opens a second connection while conn is still open. row_count is passed through
            ' ByRef, so its final value is the one set inside getChannelSCMConfigDatasetByChannel.
            ds.Merge(getChannelSCMConfigDatasetByChannel(connection_string, incoming_params, level_2_qry_xml, row_count))
            Return ds
        Catch ex As Exception
            ex.Source = "getSCMAndChannelTestSetupForEAMByAsset"
            Throw ex
        Finally
            conn.Close()
        End Try
    End Function


    ''' <summary>
    ''' Collects, for the channel, the SCM num data config, test-setup list values, the SCM config
    ''' drop list and connected SCM application types. It adds getChannelDatasetByChannel's channel
    ''' data and the default calc factors, and names the result "SCM Config".
    ''' </summary>
    Public Function getChannelSCMConfigDatasetByChannel(ByVal connection_string As String, ByVal incoming_params As String(,), ByRef level_2_qry_xml As xmlDocument, ByRef row_count As String) As DataSet
        Dim ds_temp As New DataSet
        Dim ds As New DataSet
        Dim level_3_qry_xml As Object(,) = Nothing
        Dim conn As New SqlClient.SqlConnection()

        Try

            conn = General.initializeConnection(connection_string)

            General.getQueryInfoFromXML("q_belmemex_scm_num_data_config_by_channel", level_2_qry_xml, level_3_qry_xml)
            ' row_count comes from this first query; the later calls here do not change it.
            row_count = _clsDBEACQrys.q_belmemex_scm_num_data_config_by_channel(conn, incoming_params, level_3_qry_xml, ds)

            General.getQueryInfoFromXML("q_belmemex_ts_list_values", level_2_qry_xml, level_3_qry_xml)
            ' Comes from the test query object instead of _clsDBEACQrys and gets an empty
            ' parameter array.
            _clsDBTest.q_belmemex_ts_list_values(conn, {}, level_3_qry_xml, ds_temp)
            ds.Merge(ds_temp)
            ' A fresh DataSet, so the list values already merged are not merged again by the later
            ' Merge calls.
            ds_temp = New DataSet

            General.getQueryInfoFromXML("q_belmemex_scm_config_drop_list_by_channel", level_2_qry_xml, level_3_qry_xml)
            _clsDBEACQrys.q_belmemex_scm_config_drop_list_by_channel(conn, incoming_params, level_3_qry_xml, ds)
            ds.Merge(ds_temp)

            General.getQueryInfoFromXML("q_belmemex_connected_scm_application_types_by_channel", level_2_qry_xml, level_3_qry_xml)
            _clsDBEACQrys.q_belmemex_connected_scm_application_types_by_channel(conn, incoming_params, level_3_qry_xml, ds)
            ds.Merge(ds_temp)

            ' Passing the empty string literal for the ByRef row_count makes VB hand over a
            ' temporary, so the nested call's count is discarded. This method's row_count keeps
            ' the num data config query's count.
            ds.Merge(getChannelDatasetByChannel(connection_string, incoming_params, level_2_qry_xml, ""))

            General.getQueryInfoFromXML("q_belmemex_ref_scm_default_calc_factor", level_2_qry_xml, level_3_qry_xml)
            _clsDBEACQrys.q_belmemex_ref_scm_default_calc_factor(conn, {}, level_3_qry_xml, ds)

            ds.Merge(ds_temp)

            ' Set after all merges. Merge copies tables but does not rename the target DataSet.
            ds.DataSetName = "SCM Config"
            Return ds
        Catch ex As Exception
            ex.Source = "getChannelSCMConfigDatasetByChannel"
            Throw ex
        Finally
            conn.Close()
        End Try
    End Function


    ''' <summary>
    ''' Returns the channel row, its num data, its items and the SCMs on it for the channel in
    ''' incoming_params. row_count is the channel query's count.
    ''' </summary>
    Public Function getChannelDatasetByChannel(ByVal connection_string As String, ByVal incoming_params As String(,), ByRef level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet
        Dim ds_temp As New DataSet
        Dim ds As New DataSet
        Dim level_3_qry_xml As Object(,) = Nothing
        Dim conn As New SqlClient.SqlConnection()

        Try
            conn = General.initializeConnection(connection_string)

            General.getQueryInfoFromXML("q_belmemex_channel", level_2_qry_xml, level_3_qry_xml)
            row_count = _clsDBEACQrys.q_belmemex_channel(conn, incoming_params, level_3_qry_xml, ds)

            ds_temp = New DataSet
            General.getQueryInfoFromXML("q_belmemex_channel_num_data", level_2_qry_xml, level_3_qry_xml)
            _clsDBEACQrys.q_belmemex_channel_num_data(conn, incoming_params, level_3_qry_xml, ds)
            ds.Merge(ds_temp)

            ds_temp = New DataSet
            General.getQueryInfoFromXML("q_belmemex_channel_items", level_2_qry_xml, level_3_qry_xml)
            _clsDBEACQrys.q_belmemex_channel_items(conn, incoming_params, level_3_qry_xml, ds_temp)
            ds.Merge(ds_temp)

            ds_temp = New DataSet
            General.getQueryInfoFromXML("q_belmemex_scm_info_on_channel", level_2_qry_xml, level_3_qry_xml)
            ' The definition is stored under q_belmemex_scm_info_on_channel, but the method called
            ' is q_belmemex_scm_on_channel. The lookup name has to match the XML entry, not the
            ' method.
            _clsDBEACQrys.q_belmemex_scm_on_channel(conn, incoming_params, level_3_qry_xml, ds_temp)
            ds.Merge(ds_temp)

            Return ds
        Catch ex As Exception
            ex.Source = "getChannelDatasetByChannel"
            Throw ex
        Finally
            conn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Returns the channel's items and num data together with asset num data, all read with the
    ''' same incoming_params. row_count is left unchanged.
    ''' </summary>
    Public Function getChannelOverRangeDataByChannel(ByVal connection_string As String, ByVal incoming_params As String(,), ByRef level_2_qry_xml As xmlDocument, ByRef row_count As String) As DataSet
        Dim ds_temp As New DataSet
        Dim ds As New DataSet

        Dim level_3_qry_xml As Object(,) = Nothing
        Dim conn As New SqlClient.SqlConnection()

        Try

            conn = General.initializeConnection(connection_string)

            ds_temp = New DataSet
            General.getQueryInfoFromXML("q_belmemex_channel_items", level_2_qry_xml, level_3_qry_xml)
            _clsDBEACQrys.q_belmemex_channel_items(conn, incoming_params, level_3_qry_xml, ds_temp)
            ds.Merge(ds_temp)

            ds_temp = New DataSet
            General.getQueryInfoFromXML("q_belmemex_channel_num_data", level_2_qry_xml, level_3_qry_xml)
            _clsDBEACQrys.q_belmemex_channel_num_data(conn, incoming_params, level_3_qry_xml, ds)
            ds.Merge(ds_temp)


            ds_temp = New DataSet
            General.getQueryInfoFromXML("query_as_num_data", level_2_qry_xml, level_3_qry_xml)
            ' Asset num data is read through the asset query object, using the channel's parameter
            ' grid.
            _clsDBAsset.query_as_num_data(conn, incoming_params, level_3_qry_xml, ds_temp)
            ds.Merge(ds_temp)

            Return ds
        Catch ex As Exception
            ex.Source = "getChannelDatasetByChannel"
            Throw ex
        Finally
            conn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Resolves a channel and its EAM from an asset and returns getSCMAndChannelTestSetupForEAM's
    ''' result for them.
    ''' </summary>
    Public Function getSCMAndChannelTestSetupForEAMByAsset(ByVal connection_string As String, ByVal incoming_params As String(,), ByRef level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet
        Dim ds_temp As New DataSet
        Dim ds_results As New DataSet
        Dim level_3_qry_xml As Object(,) = Nothing
        Dim conn As New SqlClient.SqlConnection()

        Dim asset_params(,) As String = changeParams(incoming_params, {"asset_uuid"})
        ' Rows 1 and 2 of this grid are overwritten below, so it needs at least three rows. Row 0
        ' keeps whatever changeParams put there.
        Dim setup_params(,) As String = changeParams(incoming_params, {"eam_uuid", "channel_uuid", "belmemex_as_nc_type_id_list"})

        Dim incoming_uuid As String
        Dim incoming_eam_uuid As String

        incoming_uuid = Guid.Empty.ToString
        ' Both keep Guid.Empty's text when the asset has no channel row.
        incoming_eam_uuid = Guid.Empty.ToString

        Try
            conn = General.initializeConnection(connection_string)

            General.getQueryInfoFromXML("q_belmemex_channel_eam_info", level_2_qry_xml, level_3_qry_xml)
            ' Runs with only the asset_uuid grid. The first row's UUID and eam_UUID columns supply
            ' the channel and the EAM.
            row_count = _clsDBEACQrys.q_belmemex_channel(conn, asset_params, level_3_qry_xml, ds_temp)
            If ds_temp.Tables(0).Rows.Count > 0 Then
                incoming_uuid = ds_temp.Tables(0).Rows(0).Item("UUID").ToString
                incoming_eam_uuid = ds_temp.Tables(0).Rows(0).Item("eam_UUID").ToString
            End If

            ' For a channel row with UUID C and eam_UUID E, the grid becomes row 1 = (eam_uuid, E,
            ' 1) and row 2 = (channel_uuid, C, 1).
            setup_params(1, 0) = "eam_uuid"
            setup_params(1, 1) = incoming_eam_uuid
            setup_params(1, 2) = "1"

            setup_params(2, 0) = "channel_uuid"
            setup_params(2, 1) = incoming_uuid
            setup_params(2, 2) = "1"

            ' The delegate opens its own connection; conn here serves only the lookup above.
            ' row_count ends as the delegate sets it.
            ds_results = getSCMAndChannelTestSetupForEAM(connection_string, setup_params, level_2_qry_xml, row_count)

            Return ds_results
        Catch ex As Exception
            ex.Source = "getSCMAndChannelTestSetupForEAMByAsset"
            Throw ex
        Finally
            conn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Resolves the channel for an EAM-based request and delegates to
    ''' getSCMAndChannelTestSetupForEAM.
    ''' </summary>
    Public Function getSCMAndChannelTestSetupForEAMByEAM(ByVal connection_string As String, ByVal incoming_params As String(,), ByRef level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet

        Dim ds_temp As New DataSet
        Dim ds_results As New DataSet
        Dim level_3_qry_xml As Object(,) = Nothing
        Dim conn As New SqlClient.SqlConnection()

        ' Row 1 is overwritten below with the channel UUID. Row 0 keeps what changeParams built
        ' from the caller's grid.
        Dim as_eam_params(,) As String = changeParams(incoming_params, {"eam_uuid", "channel_uuid"})

        Dim incoming_uuid As String = Guid.Empty.ToString
        Dim incoming_eam_uuid As String = Guid.Empty.ToString

        Try
            conn = General.initializeConnection(connection_string)

            General.getQueryInfoFromXML("q_belmemex_channel_eam_info", level_2_qry_xml, level_3_qry_xml)
            ' Unlike the asset and channel variants, this lookup runs on the caller's full
            ' incoming_params, and only the UUID column is read.
            row_count = _clsDBEACQrys.q_belmemex_channel(conn, incoming_params, level_3_qry_xml, ds_temp)
            If ds_temp.Tables(0).Rows.Count > 0 Then
                incoming_uuid = ds_temp.Tables(0).Rows(0).Item("UUID").ToString
            End If

            as_eam_params(1, 0) = "channel_uuid"
            as_eam_params(1, 1) = incoming_uuid
            as_eam_params(1, 2) = "1"

            ds_results = getSCMAndChannelTestSetupForEAM(connection_string, as_eam_params, level_2_qry_xml, row_count)

            Return ds_results
        Catch ex As Exception
            ex.Source = "getSCMAndChannelTestSetupForEAMByAsset"
            Throw ex
        Finally
            conn.Close()
        End Try
    End Function


    ''' <summary>
    ''' Resolves the EAM that owns a channel and delegates to getSCMAndChannelTestSetupForEAM.
    ''' </summary>
    Public Function getSCMAndChannelTestSetupForEAMByChannel(ByVal connection_string As String, ByVal incoming_params As String(,), ByRef level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet
        Dim ds_temp As New DataSet
        Dim ds_results As New DataSet
        Dim level_3_qry_xml As Object(,) = Nothing
        Dim conn As New SqlClient.SqlConnection()

        Dim channel_params(,) As String = changeParams(incoming_params, {"channel_uuid"})
        ' Row 2 is overwritten below with the EAM UUID, so changeParams has to return at least
        ' three rows.
        Dim setup_params(,) As String = changeParams(incoming_params, {"eam_uuid", "channel_uuid", "belmemex_as_nc_type_id_list"})

        Dim incoming_eam_uuid As String
        incoming_eam_uuid = Guid.Empty.ToString

        Try
            conn = General.initializeConnection(connection_string)


            General.getQueryInfoFromXML("q_belmemex_channel_eam_info", level_2_qry_xml, level_3_qry_xml)
            ' The lookup uses only the channel_uuid grid. An empty result leaves incoming_eam_uuid
            ' at Guid.Empty's text.
            row_count = _clsDBEACQrys.q_belmemex_channel(conn, channel_params, level_3_qry_xml, ds_temp)
            If ds_temp.Tables(0).Rows.Count > 0 Then
                incoming_eam_uuid = ds_temp.Tables(0).Rows(0).Item("eam_UUID").ToString
            End If

            setup_params(2, 0) = "eam_uuid"
            setup_params(2, 1) = incoming_eam_uuid
            setup_params(2, 2) = "1"

            ds_results = getSCMAndChannelTestSetupForEAM(connection_string, setup_params, level_2_qry_xml, row_count)

            Return ds_results
        Catch ex As Exception
            ex.Source = "getSCMAndChannelTestSetupForEAMByChannel"
            Throw ex
        Finally
            conn.Close()
        End Try
    End Function


    ''' <summary>
    ''' Gathers, for one EAM, SCM correction info, correction setup config and list values, and the
    ''' EAM list and filter values. It then adds the channel test setup from
    ''' getChannelTestSetupForEAMByChannel.
    ''' </summary>
    Public Function getSCMAndChannelTestSetupForEAM(ByVal connection_string As String, ByVal incoming_params As String(,), ByRef level_2_qry_xml As xmlDocument, ByRef row_count As String) As DataSet
        Dim ds_temp As New DataSet
        Dim ds_results As New DataSet

        Dim level_3_qry_xml As Object(,) = Nothing
        Dim conn As New SqlClient.SqlConnection()

        ' Two narrowed grids: channel_params goes to the nested channel call and as_eam_params to
        ' the EAM-level queries here.
        Dim channel_params(,) As String = changeParams(incoming_params, {"channel_uuid", "belmemex_as_nc_type_id_list"})
        Dim as_eam_params(,) As String = changeParams(incoming_params, {"eam_uuid"})


        Try
            conn = General.initializeConnection(connection_string)

            General.getQueryInfoFromXML("q_belmemex_scm_correction_info", level_2_qry_xml, level_3_qry_xml)
            ' ds_temp is the accumulating DataSet in this method; the queries write into it
            ' directly and it is what gets returned. The nested call at the end overwrites
            ' row_count.
            row_count = _clsDBEACQrys.q_belmemex_scm_correction_info(conn, as_eam_params, level_3_qry_xml, ds_temp)

            ds_results = New DataSet
            General.getQueryInfoFromXML("q_belmemex_scm_corrections_setup_config", level_2_qry_xml, level_3_qry_xml)
            _clsDBEACQrys.q_belmemex_scm_corrections_setup_config(conn, {}, level_3_qry_xml, ds_temp)
            ds_temp.Merge(ds_results)

            ds_results = New DataSet
            General.getQueryInfoFromXML("q_belmemex_scm_corrections_setup_list_values", level_2_qry_xml, level_3_qry_xml)
            _clsDBEACQrys.q_belmemex_scm_corrections_setup_list_values(conn, {}, level_3_qry_xml, ds_temp)
            ds_temp.Merge(ds_results)


            ds_results = New DataSet
            General.getQueryInfoFromXML("q_belmemex_eam_list", level_2_qry_xml, level_3_qry_xml)
            _clsDBEACQrys.q_belmemex_eam_list(conn, as_eam_params, level_3_qry_xml, ds_temp)
            ds_temp.Merge(ds_results)

            ds_results = New DataSet
            General.getQueryInfoFromXML("q_belmemex_ref_belmemex_eam_filter_values", level_2_qry_xml, level_3_qry_xml)
            _clsDBEACQrys.q_belmemex_ref_belmemex_eam_filter_values(conn, as_eam_params, level_3_qry_xml, ds_temp)
            ds_temp.Merge(ds_results)

            ' Opens a separate connection. row_count, passed ByRef, ends up as the channel query
            ' count set inside the nested call.
            ds_temp.Merge(getChannelTestSetupForEAMByChannel(connection_string, (channel_params), level_2_qry_xml, _
                                                             row_count))


            Return ds_temp
        Catch ex As Exception
            ex.Source = "getSCMAndChannelTestSetupForEAM"
            Throw ex
        Finally
            conn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Finds the first channel for an asset and returns getChannelTestSetupForEAMByChannel's result
    ''' for it.
    ''' </summary>
    Public Function getChannelTestSetupForEAMByAsset(ByVal connection_string As String, ByVal incoming_params As String(,), ByRef level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet
        Dim ds_temp As New DataSet
        Dim ds_results As New DataSet

        Dim level_3_qry_xml As Object(,) = Nothing
        Dim conn As New SqlClient.SqlConnection()

        Dim test_setup_params As String(,) = changeParams(incoming_params, {"asset_uuid"})

        Dim incoming_uuid As String
        incoming_uuid = Guid.Empty.ToString

        Try
            conn = General.initializeConnection(connection_string)

            General.getQueryInfoFromXML("q_belmemex_channel", level_2_qry_xml, level_3_qry_xml)
            ' Uses the plain q_belmemex_channel definition with only asset_uuid, and takes the
            ' first row's UUID as the channel.
            row_count = _clsDBEACQrys.q_belmemex_channel(conn, test_setup_params, level_3_qry_xml, ds_temp)
            If ds_temp.Tables(0).Rows.Count > 0 Then
                incoming_uuid = ds_temp.Tables(0).Rows(0).Item("UUID").ToString
            End If

            ' Writes into the caller's own array. Arrays are reference types, so ByVal does not
            ' copy it and the caller sees row 0 become channel_uuid. The delegate also receives
            ' every other row and passes them to its asset value queries.
            incoming_params(0, 0) = "channel_uuid"
            incoming_params(0, 1) = incoming_uuid
            incoming_params(0, 2) = "1"

            ' ds_results is still empty here, so the Merge copies the delegate's tables as they
            ' are.
            ds_results.Merge(getChannelTestSetupForEAMByChannel(connection_string, (incoming_params), level_2_qry_xml, _
                                                             row_count))


            Return ds_results
        Catch ex As Exception
            ex.Source = "getChannelTestSetupForEAMByAsset"
            Throw ex
        Finally
            conn.Close()
        End Try
    End Function


    ''' <summary>
    ''' Builds the channel test setup: the channel row, its num data, items and SCMs, test-setup num
    ''' data for the channel, and one combined table of asset numeric and character data values.
    ''' </summary>
    Public Function getChannelTestSetupForEAMByChannel(ByVal connection_string As String, ByVal incoming_params As String(,), ByRef level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet
        Dim ds_temp As New DataSet
        Dim ds_results As New DataSet

        Dim level_3_qry_xml As Object(,) = Nothing
        Dim conn As New SqlClient.SqlConnection()

        ' The channel queries use only the channel_uuid row; the two asset value queries below get
        ' the full incoming_params.
        Dim channel_params As String(,) = changeParams(incoming_params, {"channel_uuid"})

        Try
            conn = General.initializeConnection(connection_string)

            General.getQueryInfoFromXML("q_belmemex_channel", level_2_qry_xml, level_3_qry_xml)
            row_count = _clsDBEACQrys.q_belmemex_channel(conn, channel_params, level_3_qry_xml, ds_results)

            ds_temp = New DataSet
            General.getQueryInfoFromXML("q_belmemex_channel_num_data", level_2_qry_xml, level_3_qry_xml)
            _clsDBEACQrys.q_belmemex_channel_num_data(conn, channel_params, level_3_qry_xml, ds_results)
            ds_results.Merge(ds_temp)

            ds_temp = New DataSet
            General.getQueryInfoFromXML("q_belmemex_channel_items", level_2_qry_xml, level_3_qry_xml)
            _clsDBEACQrys.q_belmemex_channel_items(conn, channel_params, level_3_qry_xml, ds_temp)
            ds_results.Merge(ds_temp)

            ds_temp = New DataSet
            General.getQueryInfoFromXML("q_belmemex_scm_info_on_channel", level_2_qry_xml, level_3_qry_xml)
            _clsDBEACQrys.q_belmemex_scm_on_channel(conn, channel_params, level_3_qry_xml, ds_temp)
            ds_results.Merge(ds_temp)

            ds_temp = New DataSet
            General.getQueryInfoFromXML("q_belmemex_ts_channel_num_data_by_channel", level_2_qry_xml, level_3_qry_xml)
            _clsDBTest.q_belmemex_ts_channel_num_data_by_channel(conn, channel_params, level_3_qry_xml, ds_results)
            ds_results.Merge(ds_temp)

            ds_temp = New DataSet
            General.getQueryInfoFromXML("q_belmemex_as_num_data_value", level_2_qry_xml, level_3_qry_xml)
            ' The definition is looked up as q_belmemex_as_num_data_value. Tables(0) has to exist
            ' for the changes that follow.
            _clsDBEACQrys.q_belmemex_as_num_on_asset_by_channel(conn, incoming_params, level_3_qry_xml, ds_temp)
            ' Renamed so this table and the character value table below share one name in
            ' ds_results.
            ds_temp.Tables(0).TableName = "q_belmemex_as_num_chr_data_value"

            ' Columns.Add with only a name creates a String column. The loop copies each value as
            ' text, then the original column is dropped and the copy takes its name. A stored 12.5
            ' becomes "12.5" in the current culture's format, and a DB null becomes an empty
            ' string.
            ds_temp.Tables(0).Columns.Add("data_value_temp")
            Dim dv As DataRow
            For Each dv In ds_temp.Tables(0).Rows()
                dv("data_value_temp") = dv("data_value").ToString()
            Next dv
            ' Removing the original first lets the rename succeed; renaming to a name already in
            ' the table throws.
            ds_temp.Tables(0).Columns.Remove("data_value")
            ds_temp.Tables(0).Columns("data_value_temp").ColumnName = "data_value"

            ds_results.Merge(ds_temp)

            ds_temp = New DataSet
            General.getQueryInfoFromXML("q_belmemex_as_chr_data_value", level_2_qry_xml, level_3_qry_xml)
            _clsDBEACQrys.q_belmemex_as_chr_on_asset_by_channel(conn, incoming_params, level_3_qry_xml, ds_temp)
            ' Same name as the numeric table, so the next line can find the combined table.
            ds_temp.Tables(0).TableName = "q_belmemex_as_num_chr_data_value"
            ' Appends the character value rows to the combined table. This relies on the merge
            ' above having created that table. With preserveChanges False, incoming values replace
            ' current ones on rows matched by primary key.
            ds_results.Tables("q_belmemex_as_num_chr_data_value").Merge(ds_temp.Tables(0), False)

            Return ds_results
        Catch ex As Exception
            ex.Source = "getChannelDatasetByChannel"
            Throw ex
        Finally
            conn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Returns SCM correction info for the caller's parameters plus the correction setup config and
    ''' list values. The last two queries each run with a single blank parameter row.
    ''' </summary>
    Public Function getSCMTestSetupForEAM(ByVal connection_string As String, ByVal incoming_params As String(,), ByRef level_2_qry_xml As xmlDocument, ByRef row_count As String) As DataSet
        Dim ds_temp As New DataSet
        Dim ds_results As New DataSet
        Dim level_3_qry_xml As Object(,) = Nothing
        Dim scm_params(0, 2) As String
        Dim conn As New SqlClient.SqlConnection()

        scm_params(0, 0) = ""
        scm_params(0, 1) = ""
        scm_params(0, 2) = ""

        Try
            conn = General.initializeConnection(connection_string)

            General.getQueryInfoFromXML("q_belmemex_scm_correction_info", level_2_qry_xml, level_3_qry_xml)
            ' row_count is this correction query's count; the two later queries leave it alone.
            row_count = _clsDBEACQrys.q_belmemex_scm_correction_info(conn, incoming_params, level_3_qry_xml, ds_temp)

            ' A fresh DataSet for each query. Its tables are merged into ds_temp, which is
            ' returned.
            ds_results = New DataSet
            General.getQueryInfoFromXML("q_belmemex_scm_corrections_setup_config", level_2_qry_xml, level_3_qry_xml)
            _clsDBEACQrys.q_belmemex_scm_corrections_setup_config(conn, scm_params, level_3_qry_xml, ds_results)
            ds_temp.Merge(ds_results)

            ds_results = New DataSet
            General.getQueryInfoFromXML("q_belmemex_scm_corrections_setup_list_values", level_2_qry_xml, level_3_qry_xml)
            _clsDBEACQrys.q_belmemex_scm_corrections_setup_list_values(conn, scm_params, level_3_qry_xml, ds_results)
            ds_temp.Merge(ds_results)

            Return ds_temp
        Catch ex As Exception
            ex.Source = "getSCMTestSetupForEAM"
            Throw ex
        Finally
            conn.Close()
        End Try
    End Function


    ''' <summary>
    ''' Returns the message template, with data_value reset to an empty String column and UUID
    ''' renamed, merged with the channel's message template rows.
    ''' </summary>
    Protected Function getChannelMsgTemplate(ByVal connection_string As String, ByVal incoming_params As String(,), ByVal level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet
        Dim ds_temp As New BelmemexDataset
        Dim ds As New BelmemexDataset
        Dim msg_params As String(,) = New String(0, 2) {}
        Dim level_3_qry_xml As Object(,) = Nothing
        Dim conn As New SqlClient.SqlConnection()
        ' Used only for its type, String, when data_value is added again.
        Dim incoming_uuid As String = ""

        Try
            msg_params(0, 0) = ""
            msg_params(0, 1) = ""
            msg_params(0, 2) = ""

            conn = General.initializeConnection(connection_string)

            General.getQueryInfoFromXML("q_belmemex_msg_tmp", level_2_qry_xml, level_3_qry_xml)
            _clsDBMsgs.q_belmemex_msg_tmp(conn, msg_params, level_3_qry_xml, ds_temp)
            ' Dropping and re-adding data_value discards every value it held and makes it a String
            ' column placed at the end of the table.
            ds_temp.Tables("q_belmemex_msg_tmp").Columns.Remove("data_value")
            ds_temp.Tables("q_belmemex_msg_tmp").Columns.Add("data_value", incoming_uuid.GetType())
            ds_temp.Tables("q_belmemex_msg_tmp").Columns("UUID").ColumnName = "msg_UUID" 'rename to msg_UUID

            ds.Merge(ds_temp)
            ' Clear removes rows but keeps table definitions. The reshaped template table
            ' therefore stays in ds_temp, now empty, when ds_temp is merged again below.
            ds_temp.Clear()

            General.getQueryInfoFromXML("q_belmemex_channel_msg_tmp", level_2_qry_xml, level_3_qry_xml)
            _clsDBMsgs.q_belmemex_channel_msg_tmp(conn, incoming_params, level_3_qry_xml, ds_temp)
            ds.Merge(ds_temp)
            ds_temp.Clear()

            Return ds
        Catch ex As Exception
            ' Unlike most methods here, the error is wrapped in a new Exception that keeps the
            ' original as InnerException.
            Dim outer_ex As New Exception("Error getting channel msg template", ex)
            outer_ex.Source = "PDS::getChannelMsgTemplate"
            Throw outer_ex
        Finally
            conn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Deletes the channel's messages through _clsDBMsgs. It returns True on success and otherwise
    ''' throws a wrapped exception, so it never returns False.
    ''' </summary>
    Friend Function removeMsgByChannel(ByVal connection_string As String, ByVal incoming_params As String(,), ByVal level_2_qry_xml As XmlDocument) As Boolean
        Dim conn As New SqlClient.SqlConnection()
        Try
            conn = General.initializeConnection(connection_string)
            ' No query definition lookup is made here; Nothing is passed as the third argument.
            Me._clsDBMsgs.delete_channel_messages(conn, incoming_params, Nothing)
            Return True
        Catch ex As Exception
            Dim outer_ex As New Exception("Error removing msg by asset", ex)
            outer_ex.Source = "PDS::getMsg"
            Throw outer_ex
        Finally
            conn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Returns two tables: the event dates for the caller's parameters, and, as
    ''' q_belmemex_test_event_baseline, the same query run with the parameters built below.
    ''' </summary>
    Friend Function getBelmeMexTestEventDateList(ByVal connection_string As String, ByVal incoming_params As String(,), ByVal level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet
        Dim complete_ds As New DataSet
        Dim ds As New DataSet
        Dim level_3_qry_xml As Object(,) = Nothing

        Dim conn As New SqlClient.SqlConnection()
        Try
            conn = General.initializeConnection(connection_string)


            ' Names passed to changeParams together with baseline_params to build the grid for the
            ' second query run.
            Dim no_baseline_params As String() = {"asset_UUID", "belmemex_as_sect_id", "test_type_id", "source_filter", "baseline", "count_only"}

            Dim baseline_params(0, 2) As String
            baseline_params(0, 0) = "baseline"
            ' Integers assigned into a String array are converted, so the row becomes ("baseline",
            ' "1", "3").
            baseline_params(0, 1) = 1
            baseline_params(0, 2) = 3

            Dim final_test_event_params(,) As String = changeParams(incoming_params, no_baseline_params, baseline_params)


            General.getQueryInfoFromXML("q_belmemex_test_event_date_list", level_2_qry_xml, level_3_qry_xml)
            ' The first run uses the caller's parameters unchanged, and its table keeps its
            ' original name.
            Me._clsDBTest.q_belmemex_test_event(conn, incoming_params, level_3_qry_xml, PDL.BELMEMEX_DatabaseType.SQL_Server, ds)
            complete_ds.Merge(ds)
            ' Clear, followed by a new DataSet on the next line, makes the second run start from
            ' an empty DataSet.
            ds.Clear()

            ds = New DataSet
            General.getQueryInfoFromXML("q_belmemex_test_event_date_list", level_2_qry_xml, level_3_qry_xml)
            Me._clsDBTest.q_belmemex_test_event(conn, final_test_event_params, level_3_qry_xml, PDL.BELMEMEX_DatabaseType.SQL_Server, ds)
            ' Merge matches tables by name. Without this rename, the second run's rows would be
            ' merged into the first run's table instead of forming a separate baseline table.
            ds.Tables(0).TableName = "q_belmemex_test_event_baseline"
            complete_ds.Merge(ds)
            ds.Clear()

            ' row_count is not assigned anywhere in this method.
            Return complete_ds
        Catch ex As Exception
            ex.Source = "getBelmeMexTestEventDateList"
            Throw (ex)
        Finally
            conn.Close()
        End Try
    End Function
End Class
End Namespace
