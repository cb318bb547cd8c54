' Reads and writes drive-on-asset links, test-location and asset-type reference lists, asset
' health readings, event and segment history, baseline test data, and EAC agent, task-queue and
' EAC list records for the PDL class. Each read builds two parallel String arrays, parameter names
' and values, whose first pair is always sConnectToken with the connection string from
' _connectToken. It hands them with a query name to getList, or in one case
' processGetObjectRequest, which may fill row_count. Writes go through insertIntoDB, updateDB and
' removeFromDB keyed by an operation name, often after the passed dataset's DataSetName or table
' name is set. Boolean flags are turned into parameter values by convertCountOnly before they are
' sent.
Imports System.Security.Cryptography
Imports belmemex.util.Util
Imports belmemex.util.dbutil.SQLConnector
Imports belmemex.util
Imports belmemex.util.CredManager
Imports belmemex.util.METHODCONSTANTS

Namespace PDL.belmemex.pdl
Partial Public Class PDL
    Implements ICloneable

    ''' <summary>
    ''' Brings the stored drive-on-asset rows for asset_UUID in line with incoming_dataset. It first
    ''' reads the current rows with getDriveOnAsset. If the incoming dataset has no tables, or its
    ''' drive_on_asset table is empty, the stored rows are removed. Otherwise an update runs when
    ''' rows already exist and an insert runs when none do. For example, an asset with two stored
    ''' rows and an incoming empty drive_on_asset table ends with removeDriveOnAsset on those two
    ''' stored rows. Any exception, such as a missing drive_on_asset table, ends the sub without
    ''' being rethrown.
    ''' </summary>
    Public Sub editDriveOnAsset(asset_UUID As String, ByRef incoming_dataset As DataSet)
        Dim drive_on_asset_ds As New DataSet
        Try
            ' The stored rows drive every branch below. If this result has no table, Tables(0)
            ' throws and the catch ends the sub before anything is written.
            drive_on_asset_ds = getDriveOnAsset(asset_UUID)
            ' Tables.Count is tested first so that a dataset with no tables never reaches the
            ' Tables("drive_on_asset") lookup below.
            If incoming_dataset.Tables.Count = 0 Then
                If drive_on_asset_ds.Tables(0).Rows.Count > 0 Then
                    ' Deletion uses the rows read back from the database, not the incoming
                    ' dataset, because the incoming one has no tables to delete from.
                    removeFromDB("removeDriveOnAsset", drive_on_asset_ds)
                End If
            Else
                ' The lookup is by name rather than index, so a dataset whose tables lack
                ' drive_on_asset throws here and leaves the stored rows untouched.
                If incoming_dataset.Tables("drive_on_asset").Rows.Count = 0 Then
                    If drive_on_asset_ds.Tables(0).Rows.Count > 0 Then
                        removeFromDB("removeDriveOnAsset", drive_on_asset_ds)
                    End If
                Else
                    ' Whether a stored row exists decides update versus insert. With one stored
                    ' row and three incoming rows, updateDB receives the three rows; with zero
                    ' stored rows, they go to insertIntoDB instead.
                    If drive_on_asset_ds.Tables(0).Rows.Count > 0 Then
                        ' The first table and the dataset itself are renamed on the caller's own
                        ' object, so these names remain after return. They match the
                        ' update_drive_on_asset operation passed to updateDB.
                        incoming_dataset.Tables(0).TableName = "drive_on_asset"
                        incoming_dataset.DataSetName = "update_drive_on_asset"
                        updateDB("update_drive_on_asset", incoming_dataset, True)
                    Else
                        ' This is the same renaming as the update branch, but with
                        ' insert_drive_on_asset so that the names match the insert operation.
                        incoming_dataset.Tables(0).TableName = "drive_on_asset"
                        incoming_dataset.DataSetName = "insert_drive_on_asset"
                        insertIntoDB("insert_drive_on_asset", incoming_dataset)
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the rows in the caller's drive_on_asset table and does nothing when that table is
    ''' empty. Unlike editDriveOnAsset, it deletes exactly what is passed in rather than rows read
    ''' from the database. A missing table or a failed delete ends the sub without an exception
    ''' reaching the caller.
    ''' </summary>
    Public Sub removeDriveOnAsset(ByRef incoming_dataset As DataSet)
        Try
            If incoming_dataset.Tables("drive_on_asset").Rows.Count > 0 Then
                removeFromDB("removeDriveOnAsset", incoming_dataset)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fetches a filtered list through the getBelmeMexAssetTypesList query, using a section id list
    ''' and a tech class id. The arrays are built inside the Try, so any failure, including reading
    ''' the connection string, returns Nothing with nothing logged.
    ''' </summary>
    Public Function getRefBelmeMexSectTestTypeList(
        Optional section_id_list As String = "",
        Optional belmemex_tech_class_id As String = "",
        Optional count_only As Boolean = 0,
        Optional ByRef row_count As String = "") As DataSet

        Dim returnDataSet As DataSet = Nothing

        Try

            ' Names and values are parallel arrays: position i of one pairs with position i of the
            ' other. A new parameter must therefore go into both arrays at the same index.
            Dim paramList As String() = {
                "sConnectToken",
                "sec_id_list",
                "belmemex_tech_class_id",
                "count_only"}

            Dim paramValues As String() = {
                _connectToken.GetSqlAuthenticationConnectionString(),
                section_id_list,
                belmemex_tech_class_id,
                convertCountOnly(count_only)}

            ' Section ids go out as "sec_id_list" to the "getBelmeMexAssetTypesList" query.
            returnDataSet = getList("getBelmeMexAssetTypesList",
                             paramList,
                             paramValues,
                             row_count)

        Catch ex As Exception

        End Try

        Return returnDataSet

    End Function

    ''' <summary>
    ''' Returns test-location items from getTestLocationItemsList, with each optional filter passed
    ''' as a string that is empty by default. The result starts as an empty DataSet. If getList
    ''' throws, the error is shown through Debug.DisplayError and the caller gets that empty set
    ''' rather than Nothing.
    ''' </summary>
    Public Function getTestLocationItemsList(
        Optional belmemex_as_type_id As String = "",
        Optional test_loc_id As String = "",
        Optional belmemex_as_sect_id As String = "",
        Optional has_drive As String = "",
        Optional belmemex_tech_class_id As String = "",
        Optional excite_type As String = "",
        Optional test_loc_type_id As String = "",
        Optional count_only As Boolean = 0,
        Optional ByRef row_count As String = "") As DataSet

        Dim returnDataSet As New DataSet

        ' The parameter arrays are built outside the Try. A failure while reading the connection
        ' string from _connectToken therefore reaches the caller instead of being shown.
        Dim paramList As String() = {
            "sConnectToken",
            "belmemex_as_type_id",
            "test_loc_id",
            "belmemex_as_sect_id",
            "has_drive",
            "belmemex_tech_class_id",
            "excite_type",
            "test_loc_type_id",
            "count_only"}

        Dim paramValues As String() = {
            _connectToken.GetSqlAuthenticationConnectionString(),
            belmemex_as_type_id,
            test_loc_id,
            belmemex_as_sect_id,
            has_drive,
            belmemex_tech_class_id,
            excite_type,
            test_loc_type_id,
            convertCountOnly(count_only)}

        Try
            returnDataSet = getList("getTestLocationItemsList",
                              paramList,
                              paramValues,
                              row_count)
        Catch ex As Exception
            Debug.DisplayError(ex, "Error pdo 17548")
        End Try

        Return returnDataSet

    End Function

    ''' <summary>
    ''' Looks up asset-type options by type id, asset UUID or both. Like getTestLocationItemsList,
    ''' it returns an empty DataSet rather than Nothing when getList fails.
    ''' </summary>
    Public Function getAssetTypeOptions(
        Optional belmemex_as_type_id As String = "",
        Optional asset_uuid As String = "",
        Optional count_only As Boolean = 0,
        Optional ByRef row_count As String = "") As DataSet

        Dim returnDataSet As New DataSet

        Dim paramList As String() = {
            "sConnectToken",
            "belmemex_as_type_id",
            "asset_uuid",
            "count_only"}

        Dim paramValues As String() = {
            _connectToken.GetSqlAuthenticationConnectionString(),
            belmemex_as_type_id,
            asset_uuid,
            convertCountOnly(count_only)}

        Try
            returnDataSet = getList("getAssetTypeOptions",
                              paramList,
                              paramValues,
                              row_count)
        Catch ex As Exception
            Debug.DisplayError(ex, "Error pdo 17548")
        End Try

        Return returnDataSet


    End Function

    ''' <summary>
    ''' Fetches the test-location update reference list. Both Boolean flags go through
    ''' convertCountOnly, so no_empty_entries is sent in the same form as count_only; with the
    ''' defaults, both are False. On failure the error is shown and Nothing is returned.
    ''' </summary>
    Public Function getTestLocUpdateRefList(
        Optional belmemex_as_sect_id As String = "",
        Optional belmemex_tech_class_id As String = "",
        Optional has_drive As String = "",
        Optional excite_type As String = "",
        Optional no_empty_entries As Boolean = 0,
        Optional count_only As Boolean = 0,
        Optional ByRef row_count As String = "") As DataSet

        Dim returnDataSet As DataSet = Nothing

        Dim paramList As String() = {
            "sConnectToken",
            "belmemex_as_sect_id",
            "belmemex_tech_class_id",
            "has_drive",
            "excite_type",
            "no_empty_entries",
            "count_only"}

        Dim paramValues As String() = {
            _connectToken.GetSqlAuthenticationConnectionString(),
            belmemex_as_sect_id,
            belmemex_tech_class_id,
            has_drive,
            excite_type,
            convertCountOnly(no_empty_entries),
            convertCountOnly(count_only)}


        Try
            returnDataSet = getList("getTestLocUpdateRefList",
                      paramList,
                      paramValues,
                      row_count)
        Catch ex As Exception
            Debug.DisplayError(ex, "Error pdo 13855")
        End Try

        Return returnDataSet

    End Function


    ''' <summary>
    ''' Reads asset health rows for one site from getCComAssetHealth within an optional GMT window.
    ''' The ByAsset and ByUserAssetID variants send the same query and arguments; only the name and
    ''' value of the identifying parameter differ between the three calls. Errors are not logged
    ''' here but rethrown to the caller.
    ''' </summary>
    Public Function getCComAssetHealthBySite(
                                    site_UUID As String,
                                    Optional min_GMT As String = "",
                                    Optional max_GMT As String = "",
                                    Optional last_n_data As Integer = -1,
                                    Optional count_only As Boolean = 0,
                                    Optional ByRef row_count As String = "") As DataSet
        Try

            Dim paramList As String() = {
                            "sConnectToken",
                            "site_UUID",
                            "min_GMT",
                            "max_GMT",
                            "last_n_data",
                            "count_only"}

            ' last_n_data is an Integer placed in a String array, so it is converted implicitly;
            ' the default -1 is sent as "-1".
            Dim paramValues As String() = {
                            _connectToken.GetSqlAuthenticationConnectionString(),
                            site_UUID,
                            min_GMT,
                            max_GMT,
                            last_n_data,
                            convertCountOnly(count_only)}

            Return getList("getCComAssetHealth",
                                         paramList,
                                         paramValues,
                                         row_count)
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Uses the same query as getCComAssetHealthBySite, keyed by asset_UUID instead of site_UUID.
    ''' The time window, last_n_data and count_only behave identically.
    ''' </summary>
    Public Function getCComAssetHealthByAsset(asset_UUID As String,
                                    Optional min_GMT As String = "",
                                    Optional max_GMT As String = "",
                                    Optional last_n_data As Integer = -1,
                                    Optional count_only As Boolean = 0,
                                    Optional ByRef row_count As String = "") As DataSet
        Try

            Dim paramList As String() = {
                            "sConnectToken",
                            "asset_UUID",
                            "min_GMT",
                            "max_GMT",
                            "last_n_data",
                            "count_only"}

            Dim paramValues As String() = {
                            _connectToken.GetSqlAuthenticationConnectionString(),
                            asset_UUID,
                            min_GMT,
                            max_GMT,
                            last_n_data,
                            convertCountOnly(count_only)}

            Return getList("getCComAssetHealth",
                                         paramList,
                                         paramValues,
                                         row_count)
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Third variant of the health read, keyed by user_asset_id. Failures are rethrown as in the
    ''' other two.
    ''' </summary>
    Public Function getCComAssetHealthByUserAssetID(user_asset_id As String,
                                    Optional min_GMT As String = "",
                                    Optional max_GMT As String = "",
                                    Optional last_n_data As Integer = -1,
                                    Optional count_only As Boolean = 0,
                                    Optional ByRef row_count As String = "") As DataSet
        Try

            Dim paramList As String() = {
                            "sConnectToken",
                            "user_asset_id",
                            "min_GMT",
                            "max_GMT",
                            "last_n_data",
                            "count_only"}

            Dim paramValues As String() = {
                            _connectToken.GetSqlAuthenticationConnectionString(),
                            user_asset_id,
                            min_GMT,
                            max_GMT,
                            last_n_data,
                            convertCountOnly(count_only)}

            Return getList("getCComAssetHealth",
                                         paramList,
                                         paramValues,
                                         row_count)
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Reads event history filtered by any mix of entity, entity type, event type and date, each
    ''' empty by default. If the query fails, the error is shown and Nothing is returned.
    ''' </summary>
    Public Function getEventHistory(
        Optional entity_uuid As String = "",
        Optional entity_type As String = "",
        Optional event_type_uuid As String = "",
        Optional event_date As String = "",
        Optional count_only As Boolean = 0,
        Optional ByRef row_count As String = "") As DataSet

        Dim returnDataSet As DataSet = Nothing

        Dim paramList As String() = {
            "sConnectToken",
            "entity_uuid",
            "entity_type",
            "event_type_uuid",
            "event_date",
            "count_only"}

        Dim paramValues As String() = {
            _connectToken.GetSqlAuthenticationConnectionString(),
            entity_uuid,
            entity_type,
            event_type_uuid,
            event_date,
            convertCountOnly(count_only)}

        Try
            returnDataSet = getList("getEventHistory", paramList, paramValues, "")
        Catch ex As Exception
            Debug.DisplayError(ex, "Error pdo 18930")
        End Try

        Return returnDataSet

    End Function

    ''' <summary>
    ''' Calls the same getEventHistory query as getEventHistory, but sends only the token and
    ''' structure_only set to "1", with no filter parameters at all. If the call fails, Nothing is
    ''' returned after the error is shown.
    ''' </summary>
    Public Function getEventHistoryTemplate() As DataSet

        Dim returnDataSet As DataSet = Nothing

        Dim paramList As String() = {
            "sConnectToken",
            "structure_only"}

        Dim paramValues As String() = {
            _connectToken.GetSqlAuthenticationConnectionString(),
            "1"}

        Try
            returnDataSet = getList("getEventHistory", paramList, paramValues, "")
        Catch ex As Exception
            Debug.DisplayError(ex, "Error pdo 18402")
        End Try

        Return returnDataSet

    End Function

    ''' <summary>
    ''' Inserts event history rows through the createEventHistory operation. DataSetName is set to
    ''' insert_event_history first, on the caller's own dataset object, so the name persists after
    ''' return. return_dataset is forwarded to insertIntoDB. The result is insertIntoDB's Boolean,
    ''' or False on any exception.
    ''' </summary>
    Public Function createEventHistory(ByRef incoming_dataSet As DataSet,
                               Optional ByRef return_dataset As DataSet = Nothing) As Boolean

        Dim returnSuccess As Boolean = False

        Try
            incoming_dataSet.DataSetName = "insert_event_history"
            returnSuccess = insertIntoDB("createEventHistory", incoming_dataSet, return_dataset)

        Catch ex As Exception
            returnSuccess = False
        End Try

        Return returnSuccess

    End Function

    ''' <summary>
    ''' Reads segment history. segment_uuid is sent under the parameter name entity_uuid, the same
    ''' name getEventHistory uses for its entity filter.
    ''' </summary>
    Public Function getSegmentHistoryInfo(
        Optional segment_uuid As String = "",
        Optional count_only As Boolean = 0,
        Optional ByRef row_count As String = "") As DataSet

        Dim returnDataSet As DataSet = Nothing

        Dim paramList As String() = {
            "sConnectToken",
            "entity_uuid",
            "count_only"}

        Dim paramValues As String() = {
            _connectToken.GetSqlAuthenticationConnectionString(),
            segment_uuid,
            convertCountOnly(count_only)}

        Try
            returnDataSet = getList("getSegmentHistoryInfo", paramList, paramValues, "")
        Catch ex As Exception
            Debug.DisplayError(ex, "Error pdo 18402")
        End Try

        Return returnDataSet

    End Function

    ''' <summary>
    ''' Overload without belmemex_tech_class_id. Here a positional fourth argument is count_only,
    ''' whereas in the overload below the fourth position is the tech class id.
    ''' </summary>
    Public Function getBelmeMexTestEventLatestBaselineTests(
        asset_UUID As String,
        Optional belmemex_as_sect_id As String = "",
        Optional test_type_id As String = "",
        Optional count_only As Boolean = 0,
        Optional ByRef row_count As String = "") As DataSet

        Try
            ' Forwards to the overload below with an empty belmemex_tech_class_id. The arguments
            ' are positional, so their order must match that overload.
            Return getBelmeMexTestEventLatestBaselineTests(asset_UUID, belmemex_as_sect_id, test_type_id, "", count_only, row_count)
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Full form: asks getTestEventBaseLines for an asset's baseline tests, with baseline fixed to
    ''' "1" and the section, test type and tech class as optional filters. Errors are rethrown to
    ''' the caller.
    ''' </summary>
    Public Function getBelmeMexTestEventLatestBaselineTests(
        asset_UUID As String,
        Optional belmemex_as_sect_id As String = "",
        Optional test_type_id As String = "",
        Optional belmemex_tech_class_id As String = "",
        Optional count_only As Boolean = 0,
        Optional ByRef row_count As String = "") As DataSet

        Try

            Dim paramList As String() = {
                "sConnectToken",
                "asset_UUID",
                "baseline",
                "belmemex_as_sect_id",
                "test_type_id",
                "belmemex_tech_class_id",
                "count_only"}

            Dim paramValues As String() = {
                _connectToken.GetSqlAuthenticationConnectionString(),
                asset_UUID,
                "1",
                belmemex_as_sect_id,
                test_type_id,
                belmemex_tech_class_id,
                convertCountOnly(count_only)}

            Return getList("getTestEventBaseLines",
                                         paramList,
                                         paramValues,
                                         row_count)
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Reads EAC agent rows for one EAC, optionally narrowed to a single agent. structure_only and
    ''' count_only both go through convertCountOnly. If the query fails, Nothing is returned after
    ''' the error is shown.
    ''' </summary>
    Public Function getEACAgent(
        eac_UUID As String,
        Optional agent_UUID As String = "",
        Optional structure_only As Boolean = 0,
        Optional count_only As Boolean = 0,
        Optional ByRef row_count As String = "") As DataSet

        Dim returnDataSet As DataSet = Nothing

        Dim paramList As String() = {
            "sConnectToken",
            "eac_uuid",
            "agent_uuid",
            "structure_only",
            "count_only"}

        Dim paramValues As String() = {
            _connectToken.GetSqlAuthenticationConnectionString(),
            eac_UUID,
            agent_UUID,
            convertCountOnly(structure_only),
            convertCountOnly(count_only)}

        Try
            returnDataSet = getList("getEACAgent", paramList, paramValues, row_count)
        Catch ex As Exception
            Debug.DisplayError(ex, "Error pdo 18279")
        End Try

        Return returnDataSet

    End Function

    ''' <summary>
    ''' Deletes the agent rows in incoming_dataset through the removeEACAgent operation.
    ''' returnSuccess starts as the Boolean default False, so an exception yields False after the
    ''' error is shown.
    ''' </summary>
    Public Function removeEACAgent(ByRef incoming_dataset As DataSet) As Boolean

        Dim returnSuccess As Boolean

        Try
            returnSuccess = removeFromDB("removeEACAgent", incoming_dataset)
        Catch ex As Exception
            Debug.DisplayError(ex, "Error pdo 18302")
        End Try

        Return returnSuccess

    End Function

    ''' <summary>
    ''' Inserts agent rows through the createEACAgent operation. The two empty argument slots leave
    ''' insertIntoDB's fourth and fifth optional parameters at their defaults. True and
    ''' r_stat_type_code, which is 1 unless given, fill the sixth and seventh. On exception the
    ''' result is False.
    ''' </summary>
    Public Function createEACAgent(ByRef incoming_dataSet As DataSet,
                                    Optional ByRef return_dataset As DataSet = Nothing,
                                    Optional r_stat_type_code As Integer = 1) As Boolean

        Dim returnSuccess As Boolean = False

        Try
            returnSuccess = insertIntoDB("createEACAgent", incoming_dataSet, return_dataset,,, True, r_stat_type_code)
        Catch ex As Exception
            returnSuccess = False
        End Try

        Return returnSuccess


    End Function

    ''' <summary>
    ''' Sends only the modified rows of eac_agent_dataset to the editEACAgent operation.
    ''' GetChanges(DataRowState.Modified) leaves out added and deleted rows and returns Nothing when
    ''' no row is modified; isValidDataset then decides whether updateDB runs. The result is True
    ''' whenever no exception occurs, including when nothing was sent. GetChanges runs outside the
    ''' Try, so a Nothing argument throws to the caller.
    ''' </summary>
    Public Function editEACAgent(eac_agent_dataset As DataSet) As Boolean

        Dim changed_dataset As DataSet = eac_agent_dataset.GetChanges(DataRowState.Modified)
        Dim returnSuccess As Boolean = False

        Try
            If Global.belmemex.util.General.isValidDataset(changed_dataset) Then updateDB("editEACAgent", changed_dataset)
            returnSuccess = True
        Catch ex As Exception

        End Try

        Return returnSuccess

    End Function

    ''' <summary>
    ''' Asks for plot-point data for one asset, section and test type. The data is limited to the
    ''' measurement location types in belmemex_mloc_type_id_list and an optional event time window.
    ''' schedule_and_surveillance_test_only defaults to 1, which converts to True, and is sent as
    ''' sched_surv_test_only. Unlike the other flags, it is on unless the caller passes False.
    ''' Errors are rethrown.
    ''' </summary>
    Public Function getBelmeMexTestEventNumDataPlotPointsByAsset(asset_UUID As String,
                                                belmemex_as_sect_id As String,
                                                test_type_id As String,
                                                belmemex_mloc_type_id_list As String,
                                                Optional min_gmt_event As String = "",
                                                Optional max_gmt_event As String = "",
                                                Optional schedule_and_surveillance_test_only As Boolean = 1,
                                                Optional count_only As Boolean = 0,
                                                Optional ByRef row_count As String = "") As DataSet

        Try

            Dim paramList As String() = {
            "sConnectToken",
            "asset_UUID",
            "belmemex_as_sect_id",
            "test_type_id",
            "belmemex_mloc_type_id_list",
            "min_gmt_event",
            "max_gmt_event",
            "sched_surv_test_only",
            "count_only"}

            Dim paramValues As String() = {
                _connectToken.GetSqlAuthenticationConnectionString(),
                asset_UUID,
                belmemex_as_sect_id,
                test_type_id,
                belmemex_mloc_type_id_list,
                min_gmt_event,
                max_gmt_event,
                convertCountOnly(schedule_and_surveillance_test_only),
                convertCountOnly(count_only)}

            Return getList("getBelmeMexTestEventNumDataPlotPointsByAsset",
                                         paramList,
                                         paramValues,
                                         row_count)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Reuses the getEACList query with NOT_LINKED_TO_SITES fixed to "1" and no site, UUID or
    ''' serial filter. Errors are shown and Nothing is returned.
    ''' </summary>
    Public Function getEACListNotLinkedToSites(
        Optional count_only As Boolean = 0,
        Optional ByRef row_count As String = "") As DataSet

        Dim returnDataSet As DataSet = Nothing

        Dim paramList As String() = {
        "sConnectToken",
        "NOT_LINKED_TO_SITES",
        "count_only"}

        Dim paramValues As String() = {
            _connectToken.GetSqlAuthenticationConnectionString(),
            "1",
            convertCountOnly(count_only)}

        Try
            returnDataSet = getList("getEACList",
                              paramList,
                              paramValues,
                              row_count)
        Catch ex As Exception
            Debug.DisplayError(ex, "Error pdo 17733")
        End Try

        Return returnDataSet

    End Function

    ''' <summary>
    ''' Reads last-seen information for an EAC, an agent or both from getEACLastSeenInfo; both keys
    ''' are empty by default.
    ''' </summary>
    Public Function getEACLastSeenInfo(Optional eac_uuid As String = "",
                                        Optional agent_uuid As String = "",
                                        Optional count_only As Boolean = 0,
                                        Optional ByRef row_count As String = "") As DataSet

        Dim returnDataSet As DataSet = Nothing

        Dim paramList As String() = {
        "sConnectToken",
        "eac_uuid",
        "agent_uuid",
        "count_only"}

        Dim paramValues As String() = {
            _connectToken.GetSqlAuthenticationConnectionString(),
            eac_uuid,
            agent_uuid,
            convertCountOnly(count_only)}


        Try
            returnDataSet = getList("getEACLastSeenInfo",
                              paramList,
                              paramValues,
                              row_count)
        Catch ex As Exception
            Debug.DisplayError(ex, "Error pdo 19184")
        End Try

        Return returnDataSet

    End Function

    ''' <summary>
    ''' Lists EACs by site code, UUID or serial. eac_UUID and eac_serial are sent under the names
    ''' UUID and serial, so the entries in paramList must keep the names the query expects rather
    ''' than the argument names.
    ''' </summary>
    Public Function getEACList(
        Optional site_code As String = "",
        Optional eac_UUID As String = "",
        Optional eac_serial As String = "",
        Optional count_only As Boolean = 0,
        Optional ByRef row_count As String = "") As DataSet

        Dim returnDataSet As DataSet = Nothing

        Dim paramList As String() = {
        "sConnectToken",
        "site_code",
        "UUID",
        "serial",
        "count_only"}

        Dim paramValues As String() = {
            _connectToken.GetSqlAuthenticationConnectionString(),
            site_code,
            eac_UUID,
            eac_serial,
            convertCountOnly(count_only)}

        Try
            returnDataSet = getList("getEACList",
                              paramList,
                              paramValues,
                              row_count)
        Catch ex As Exception
            Debug.DisplayError(ex, "Error pdo 17733")
        End Try

        Return returnDataSet

    End Function

    ''' <summary>
    ''' Reads commands from the EAC task queue by EAC UUID or serial and by completion value.
    ''' eac_task_only is always sent as "1" and get_first_result goes through convertCountOnly.
    ''' completed_value is passed as the caller's raw string.
    ''' </summary>
    Public Function getEACCommandFromTaskQueue(
        Optional eac_uuid As String = "",
        Optional eac_serial_id As String = "",
        Optional completed_value As String = "",
        Optional get_first_result As Boolean = 0,
        Optional count_only As Boolean = 0,
        Optional ByRef row_count As String = "") As DataSet

        Dim returnDataSet As DataSet = Nothing

        Dim paramList As String() = {
        "sConnectToken",
        "eac_uuid",
        "eac_serial_id",
        "completed",
        "get_first_result",
        "eac_task_only",
        "count_only"}

        Dim paramValues As String() = {
            _connectToken.GetSqlAuthenticationConnectionString(),
            eac_uuid,
            eac_serial_id,
            completed_value,
            convertCountOnly(get_first_result),
            "1",
            convertCountOnly(count_only)}

        Try
            returnDataSet = getList("getEACTaskQueue",
                              paramList,
                              paramValues,
                              row_count)
            ' The data_value column is decoded in place before the dataset is returned, so callers
            ' receive decoded values. If getList throws, this step is skipped and Nothing is
            ' returned.
            unicodeDecodeDataColumn(returnDataSet, "data_value")
        Catch ex As Exception
            Debug.DisplayError(ex, "Error pdo 18635")
        End Try

        Return returnDataSet

    End Function

    ''' <summary>
    ''' Lists EAMs and SCMs on an EAC, filtered by EAC UUID, EAM UUID or both, with empty strings by
    ''' default.
    ''' </summary>
    Public Function getEAMAndSCMOnEACList(Optional eac_UUID As String = "",
        Optional eam_UUID As String = "",
        Optional count_only As Boolean = 0,
        Optional ByRef row_count As String = "") As DataSet

        Dim returnDataSet As DataSet = Nothing

        Dim paramList As String() = {
        "sConnectToken",
        "eac_UUID",
        "eam_UUID",
        "count_only"}

        Dim paramValues As String() = {
            _connectToken.GetSqlAuthenticationConnectionString(),
            eac_UUID,
            eam_UUID,
            convertCountOnly(count_only)}


        Try
            ' This is the only call in this file that goes through processGetObjectRequest instead
            ' of getList. It passes the same name and value arrays and row_count.
            returnDataSet = processGetObjectRequest("getEAMAndSCMOnEACList",
                              paramList,
                              paramValues,
                              row_count)
        Catch ex As Exception
            Debug.DisplayError(ex, "Error pdo 18472")
        End Try

        Return returnDataSet

    End Function

    ''' <summary>
    ''' Lists SCMs reported as hanging on an EAC by sending hanging_scm_on_eac fixed to "1" to
    ''' getEACHangingSCMsList. On failure the error is shown and Nothing is returned.
    ''' </summary>
    Public Function getEACHangingSCMsList(
        Optional count_only As Boolean = 0,
        Optional ByRef row_count As String = "") As DataSet

        Dim returnDataSet As DataSet = Nothing

        Dim paramList As String() = {
            "sConnectToken",
            "hanging_scm_on_eac",
            "count_only"}

        Dim paramValues As String() = {
            _connectToken.GetSqlAuthenticationConnectionString(),
            "1",
            convertCountOnly(count_only)}

        Try
            returnDataSet = getList("getEACHangingSCMsList",
                              paramList,
                              paramValues,
                              row_count)
        Catch ex As Exception
            Debug.DisplayError(ex, "Error pdo 18509")
        End Try

        Return returnDataSet

    End Function

End Class
End Namespace
