' Wraps backend requests for channels on segments, channel test setups and messages, SCMs, SCMs on
' EAMs and SCM correction info, as members of the PDL partial class. Each read builds two
' index-paired string arrays, parameter names and values, with the connection string first under
' "sConnectToken". It passes them, with a request name, to getList or processGetObjectRequest.
' Writes rename the caller's dataset (and sometimes its first table) before calling insertIntoDB,
' updateDB or removeFromDB. Failure handling varies by method: some rethrow, some log through
' Debug.DisplayError, and some silently return Nothing or False, so callers must check results.
Imports System.Xml
Imports belmemex.util

Namespace PDL.belmemex.pdl
Partial Public Class PDL
    Implements ICloneable

#Region "variables"

#End Region

#Region "Channel Unit Tests"

#Region "Channel Test Setup"
    ''' <summary>
    ''' Any exception is rethrown to the caller, so a failed request raises rather than returning
    ''' Nothing.
    ''' </summary>
    Function getSCMAndChannelTestSetupForEAMByAsset(asset_uuid As String, Optional ByVal belmemex_as_nc_type_id_list As String = "", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Try
            ' The two arrays are matched by position: element N of valuesList is the value for
            ' name N of parmsList, so a new parameter must be added at the same index in both.
            Dim parmsList() As String = {"sConnectToken", "asset_uuid", "belmemex_as_nc_type_id_list", "count_only"}
            ' count_only goes through convertCountOnly because valuesList holds only strings.
            Dim valuesList() As String = {_connectToken.GetSqlAuthenticationConnectionString(), asset_uuid, belmemex_as_nc_type_id_list, convertCountOnly(count_only)}
            Return processGetObjectRequest("getSCMAndChannelTestSetupForEAMByAsset", parmsList, valuesList, row_count)

        Catch e As Exception
            Throw e
        End Try
    End Function

#Region "Channels on Segment"

#Region "Flat"

    ''' <summary>
    ''' Every filter is optional; empty strings are sent as they are. Both Boolean flags are
    ''' converted with convertCountOnly. Any exception is swallowed and the method returns Nothing,
    ''' so a Nothing result can mean a failed request.
    ''' </summary>
    Function getChannelOnSegment(Optional ByVal segment_uuid As String = "",
                                 Optional ByVal channel_uuid As String = "",
                                 Optional ByVal structure_only As Boolean = False,
                                 Optional ByVal count_only As Boolean = False,
                                 Optional ByRef row_count As String = "") As DataSet
        Dim returnDataSet As DataSet = Nothing
        Try
            Dim parmsList() As String = {"sConnectToken", "segment_uuid", "channel_uuid", "structure_only", "count_only"}
            Dim valuesList() As String = {_connectToken.GetSqlAuthenticationConnectionString(), segment_uuid, channel_uuid, convertCountOnly(structure_only), convertCountOnly(count_only)}
            returnDataSet = getList("getChannelOnSegment", parmsList, valuesList, row_count)
        Catch e As Exception
        End Try
        Return returnDataSet
    End Function

    ''' <summary>
    ''' Sends the dataset to removeFromDB only when its first table has rows. An empty first table
    ''' returns False without a backend call. A Nothing dataset, or one with no tables, throws
    ''' inside the Try, is logged with the "22918" tag and also yields False.
    ''' </summary>
    Function removeChannelOnSegment(ByRef channel_on_segment_dataset As DataSet) As Boolean
        Dim returnValue As Boolean = False
        Try

            If channel_on_segment_dataset.Tables(0).Rows.Count > 0 Then
                returnValue = removeFromDB("removeChannelOnSegment", channel_on_segment_dataset)
            End If
        Catch e As Exception

            Debug.DisplayError(e, "Error pdo 22918")
            returnValue = False
        End Try
        Return returnValue
    End Function

    Public Function CreateChannelOnSegment(ByRef incoming_dataset As DataSet, Optional ByRef return_dataset As DataSet = Nothing) As Boolean
        Dim returnValue As Boolean = False

        Try
            ' Both renames change the caller's dataset object, not a copy, and they happen before
            ' the insert whether or not it succeeds.
            incoming_dataset.DataSetName = "insert_channel_on_segment"
            incoming_dataset.Tables(0).TableName = "channel_on_segment"
            ' Unlike the other create methods, this one forwards no site code. On any exception it
            ' returns False without logging.
            returnValue = insertIntoDB("insert_channel_on_segment", incoming_dataset, return_dataset,,, True, 1)
        Catch e As Exception
            returnValue = False
        End Try

        Return returnValue

    End Function

#End Region

#Region "Template"
    ''' <summary>
    ''' has_drive is also converted with convertCountOnly, so it is sent in the same string form as
    ''' count_only. Exceptions are rethrown.
    ''' </summary>
    Function getChannelTSAndSCMTemplate(belmemex_as_type_id As String, multi_mode As String, Optional ByVal eam_uuid As String = "", Optional ByVal asset_assignment As String = "", Optional ByVal slot As String = "", Optional has_drive As Boolean = False, Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Try
            Dim parmsList() As String = {"sConnectToken", "belmemex_as_type_id", "multi_mode", "eam_uuid", "asset_assignment", "slot", "has_drive", "count_only"}
            Dim valuesList() As String = {_connectToken.GetSqlAuthenticationConnectionString(), belmemex_as_type_id, multi_mode, eam_uuid, asset_assignment, slot, convertCountOnly(has_drive), convertCountOnly(count_only)}
            Return processGetObjectRequest("getChannelTSAndSCMTemplate", parmsList, valuesList, row_count)
        Catch e As Exception
            Throw e
        End Try
    End Function

#End Region

#End Region

    ''' <summary>
    ''' Differs from getChannelSCMAndCorrectionsConfigDatasetByChannel only in its request name.
    ''' Exceptions are rethrown.
    ''' </summary>
    Function getChannelSCMConfigDatasetByChannel(channel_uuid As String, Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Try
            Dim parmsList() As String = {"sConnectToken", "channel_uuid", "count_only"}
            Dim valuesList() As String = {_connectToken.GetSqlAuthenticationConnectionString(), channel_uuid, convertCountOnly(count_only)}
            Return processGetObjectRequest("getChannelSCMConfigDatasetByChannel", parmsList, valuesList, row_count)
        Catch e As Exception
            Throw e
        End Try
    End Function


    Function getChannelSCMAndCorrectionsConfigDatasetByChannel(channel_uuid As String, Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Try
            Dim parmsList() As String = {"sConnectToken", "channel_uuid", "count_only"}
            Dim valuesList() As String = {_connectToken.GetSqlAuthenticationConnectionString(), channel_uuid, convertCountOnly(count_only)}
            Return processGetObjectRequest("getChannelSCMAndCorrectionsConfigDatasetByChannel", parmsList, valuesList, row_count)
        Catch e As Exception
            Throw e
        End Try
    End Function

#Region "BelmeMex Global "

    ''' <summary>
    ''' The arrays are built before the Try, so an exception while reading the connection string
    ''' reaches the caller. An exception from getList is swallowed and the method returns Nothing.
    ''' </summary>
    Function getChannelTestSetupBelmeMexGlobalByAsType(belmemex_as_type_id As String, Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Dim returnDataSet As DataSet = Nothing
        Dim parmsList() As String = {"sConnectToken", "belmemex_as_type_id", "count_only"}
        Dim valuesList() As String = {_connectToken.GetSqlAuthenticationConnectionString(), belmemex_as_type_id, convertCountOnly(count_only)}

        Try
            returnDataSet = getList("getChannelTestSetupBelmeMexGlobalByAsType", parmsList, valuesList, row_count)
        Catch e As Exception
        End Try
        Return returnDataSet
    End Function
    ''' <summary>
    ''' An empty belmemex_channel_g_ts_id is sent as is. Error handling matches
    ''' getChannelTestSetupBelmeMexGlobalByAsType.
    ''' </summary>
    Function getChannelTestSetupBelmeMexGlobal(Optional ByVal belmemex_channel_g_ts_id As String = "", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Dim returnDataSet As DataSet = Nothing
        Dim parmsList() As String = {"sConnectToken", "belmemex_channel_g_ts_id", "count_only"}
        Dim valuesList() As String = {_connectToken.GetSqlAuthenticationConnectionString(), belmemex_channel_g_ts_id, convertCountOnly(count_only)}

        Try
            returnDataSet = getList("getChannelTestSetupBelmeMexGlobal", parmsList, valuesList, row_count)
        Catch e As Exception
        End Try
        Return returnDataSet
    End Function

#Region "Template"
    Function createChannelEAMTSAndSCM(ByRef incoming_dataset As DataSet, Optional ByRef return_dataset As DataSet = Nothing, Optional ByVal site_code As String = "") As Boolean
        Dim returnValue As Boolean = False
        Try
            ' Only the dataset is renamed; table names are sent as the caller set them. The
            ' request name passed on differs from the dataset name.
            incoming_dataset.DataSetName = "insert_channel_ts_and_sc"
            returnValue = insertIntoDB("createChannelTSAndSCM", incoming_dataset, return_dataset,,, True, 1, site_code)
        Catch e As Exception
            returnValue = False
        End Try

        Return returnValue
    End Function

#End Region

#End Region

#End Region
#End Region

#Region "SCM"
    ''' <summary>
    ''' Same guard as removeChannelOnSegment. It calls removeFromDB only when the first table has
    ''' rows, and logs failures with the "19335" tag before returning False.
    ''' </summary>
    Function removeChannel(ByRef channel_dataset As DataSet) As Boolean
        Dim returnValue As Boolean = False
        Try
            If channel_dataset.Tables(0).Rows.Count > 0 Then
                returnValue = removeFromDB("removeChannel", channel_dataset)
            End If
        Catch e As Exception
            Debug.DisplayError(e, "Error pdo 19335")
            returnValue = False
        End Try
        Return returnValue
    End Function

    ''' <summary>
    ''' Failures are logged and the method returns Nothing. Connection-string errors happen outside
    ''' the Try and propagate.
    ''' </summary>
    Public Function getChannelInfoOnSegment(segment_uuid As String, Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Dim returnDataSet As DataSet = Nothing
        Dim parmsList() As String = {"sConnectToken", "segment_uuid", "count_only"}
        Dim valuesList() As String = {_connectToken.GetSqlAuthenticationConnectionString(), segment_uuid, convertCountOnly(count_only)}

        Try
            returnDataSet = getList("getChannelInfoOnSegment", parmsList, valuesList, row_count)
        Catch e As Exception
            Debug.DisplayError(e, "Error pdo 18581")

        End Try
        Return returnDataSet
    End Function

    ''' <summary>
    ''' Same pattern as getChannelInfoOnSegment, with the method name as the log tag.
    ''' </summary>
    Public Function getAssetTypeIdOnSegment(segment_uuid As String, Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Dim returnDataSet As DataSet = Nothing
        Dim parmsList() As String = {"sConnectToken", "segment_uuid", "count_only"}
        Dim valuesList() As String = {_connectToken.GetSqlAuthenticationConnectionString(), segment_uuid, convertCountOnly(count_only)}

        Try
            returnDataSet = getList("getAssetTypeIdOnSegment", parmsList, valuesList, row_count)
        Catch e As Exception
            Debug.DisplayError(e, "Error pdo getAssetTypeIdOnSegment")

        End Try
        Return returnDataSet
    End Function

    ''' <summary>
    ''' Sends, per changed table, only its changed rows to updateDB under a request name chosen by
    ''' the table's name. Tables with other names, or with no changes, are skipped. An exception
    ''' stops the loop and is rethrown, so tables already sent stay updated.
    ''' </summary>
    Public Sub editChannelTestSetupDataset(ByRef channel_test_setup_dataset As DataSet, selected_site As String)
        Try
            Dim updateDS As DataSet
            Dim tempDT As DataTable = Nothing
            For Each dt As DataTable In channel_test_setup_dataset.Tables
                ' GetChanges returns a new table holding only added, modified or deleted rows, or
                ' Nothing when there are none. The caller's rows keep their row states.
                tempDT = dt.GetChanges()
                If tempDT IsNot Nothing Then
                    Select Case dt.TableName
                        Case "q_belmemex_ts_channel_num_data_by_channel"
                            updateDS = New DataSet("update_ts_channel_num_data")
                            ' The copy can be added to updateDS because it has no owning DataSet.
                            ' The original dt belongs to channel_test_setup_dataset and could not
                            ' be added to a second DataSet.
                            updateDS.Tables.Add(tempDT)
                            updateDS.Tables(0).TableName = "ts_channel_num_data"
                            updateDB(updateDS.DataSetName, updateDS, True, False, selected_site, True)
                        Case "q_belmemex_ts_channel_test_location_by_channel_id"
                            updateDS = New DataSet("update_ts_channel_test_location")
                            updateDS.Tables.Add(tempDT)
                            updateDS.Tables(0).TableName = "ts_channel_test_location"
                            updateDB(updateDS.DataSetName, updateDS, True, False, selected_site, True)
                        Case "q_belmemex_channel_messages"
                            updateDS = New DataSet("update_channel_msgs")
                            updateDS.Tables.Add(tempDT)
                            updateDS.Tables(0).TableName = "messages"
                            ' Only the messages table has its data_value column ASCII-encoded
                            ' before sending. The other two tables go out unchanged.
                            asciiEncodeDataColumn(updateDS, "data_value")
                            updateDB(updateDS.DataSetName, updateDS, True, False, selected_site, True)
                    End Select
                End If

            Next
        Catch e As Exception
            Throw e
        End Try
    End Sub
    ''' <summary>
    ''' Same change-set pattern as editChannelTestSetupDataset, for four channel tables and without
    ''' any column encoding. The test-location table is handled identically in both methods.
    ''' </summary>
    Public Sub editChannelInfoDataset(ByRef channel_info_dataset As DataSet, selected_site As String)
        Try
            Dim updateDS As DataSet
            Dim tempDT As DataTable = Nothing
            For Each dt As DataTable In channel_info_dataset.Tables
                tempDT = dt.GetChanges()
                If tempDT IsNot Nothing Then
                    Select Case dt.TableName
                        Case "q_belmemex_channel"
                            updateDS = New DataSet("update_channel")
                            updateDS.Tables.Add(tempDT)
                            updateDS.Tables(0).TableName = "channel"
                            updateDB(updateDS.DataSetName, updateDS, True, False, selected_site, True)
                        Case "q_belmemex_channel_num_data"
                            updateDS = New DataSet("update_channel_num_data")
                            updateDS.Tables.Add(tempDT)
                            updateDS.Tables(0).TableName = "channel_num_data"
                            updateDB(updateDS.DataSetName, updateDS, True, False, selected_site, True)
                        Case "q_belmemex_channel_items"
                            updateDS = New DataSet("update_channel_items")
                            updateDS.Tables.Add(tempDT)
                            updateDS.Tables(0).TableName = "channel_items"
                            updateDB(updateDS.DataSetName, updateDS, True, False, selected_site, True)
                        Case "q_belmemex_ts_channel_test_location_by_channel_id"
                            updateDS = New DataSet("update_ts_channel_test_location")
                            updateDS.Tables.Add(tempDT)
                            updateDS.Tables(0).TableName = "ts_channel_test_location"
                            updateDB(updateDS.DataSetName, updateDS, True, False, selected_site, True)
                    End Select
                End If

            Next
        Catch e As Exception
            Throw e
        End Try
    End Sub
    ''' <summary>
    ''' Sends only modified rows. Added and deleted rows are not part of the change set.
    ''' </summary>
    Function editBelmeMexTestEventChannelTestSetup(ByVal new_dataset As DataSet) As Boolean
        ' GetChanges runs outside the Try, so a Nothing new_dataset raises to the caller instead
        ' of returning False.
        Dim edit_dataset As DataSet = new_dataset.GetChanges(DataRowState.Modified)
        Dim returnValue As Boolean = False
        Try
            If General.isValidDataset(edit_dataset) Then
                edit_dataset.DataSetName = "update_belmemex_test_event_channel_test_setup"
                ' Only the first table of the change set is renamed; data_value is Unicode-encoded
                ' before the update.
                edit_dataset.Tables(0).TableName = "belmemex_test_event_channel_test_setup"
                unicodeEncodeDataColumn(edit_dataset, "data_value")
                updateDB("update_belmemex_test_event_channel_test_setup", edit_dataset, True)
            End If
            ' Reached whenever nothing threw, including when the validity check fails and nothing
            ' is sent. False therefore means only that an exception occurred.
            returnValue = True

        Catch e As Exception
        End Try
        Return returnValue
    End Function
    ''' <summary>
    ''' Inserts the message rows in table q_belmemex_msg_tmp under the enterprise of the first site
    ''' returned for site_code. It returns False when that table fails the check, when no site row
    ''' is found, or on any exception, which is swallowed.
    ''' </summary>
    Function createMultipleChannelMsgs(ByRef channel_messages_dataset As DataSet, Optional ByRef return_dataset As DataSet = Nothing, Optional ByVal site_code As String = "") As Boolean
        Dim returnValue As Boolean = False
        ' tempDS is the same object as channel_messages_dataset, so the encoding below is visible
        ' in what gets inserted.
        Dim tempDS As DataSet = channel_messages_dataset
        Try
            If General.isValidDatatable(tempDS, "q_belmemex_msg_tmp") Then
                ' Encoding happens before the site lookup, so the caller's data_value column is
                ' altered even if no insert follows.
                unicodeEncodeDataColumn(channel_messages_dataset, "data_value", "q_belmemex_msg_tmp")
                Dim siteTable As New DataSet
                siteTable = getSitesList(site_code) ' Get the Enterprise and site Id of the new address
                ' If getSitesList returns a dataset without tables, or Nothing, the exception is
                ' swallowed and the result stays False.
                If siteTable.Tables(0).Rows.Count > 0 Then
                    Dim myRow As DataRow = siteTable.Tables(0).Rows(0)
                    ' With a local database, the licensing serial number is the fifth argument.
                    ' Otherwise only the first five characters of site_id are passed, for example
                    ' a 9-character site_id contributes its first 5.
                    If HasLocalDB() Then
                        returnValue = insertIntoDB("createChannelMsgs", tempDS, return_dataset, CStr(myRow.Item("enterprise_id")), _licensing.SerialNumber,,, site_code)
                    Else
                        returnValue = insertIntoDB("createChannelMsgs", tempDS, return_dataset, CStr(myRow.Item("enterprise_id")), Left(myRow.Item("site_id"), 5),,, site_code)
                    End If
                    myRow = Nothing
                End If
            End If
        Catch e As Exception
        End Try
        Return returnValue

    End Function
    ''' <summary>
    ''' Identical to createMultipleChannelMsgs except for the "createChannelMsg" request name.
    ''' </summary>
    Function createSingleChannelMsg(ByRef channel_message_dataset As DataSet, Optional ByRef return_dataset As DataSet = Nothing, Optional ByVal site_code As String = "") As Boolean
        Dim returnValue As Boolean = False
        Dim tempDS As DataSet = channel_message_dataset
        Try
            If General.isValidDatatable(tempDS, "q_belmemex_msg_tmp") Then
                unicodeEncodeDataColumn(channel_message_dataset, "data_value", "q_belmemex_msg_tmp")
                Dim siteTable As New DataSet
                siteTable = getSitesList(site_code) ' Get the Enterprise and site Id of the new address
                If siteTable.Tables(0).Rows.Count > 0 Then
                    Dim myRow As DataRow = siteTable.Tables(0).Rows(0)
                    If HasLocalDB() Then
                        returnValue = insertIntoDB("createChannelMsg", tempDS, return_dataset, CStr(myRow.Item("enterprise_id")), _licensing.SerialNumber,,, site_code)
                    Else
                        returnValue = insertIntoDB("createChannelMsg", tempDS, return_dataset, CStr(myRow.Item("enterprise_id")), Left(myRow.Item("site_id"), 5),,, site_code)
                    End If
                    myRow = Nothing
                End If
            End If
        Catch e As Exception
        End Try
        Return returnValue

    End Function

    ''' <summary>
    ''' Unlike the other methods here, this one builds the interface request XML itself and picks
    ''' the transport.
    ''' </summary>
    Public Function removeMsgByChannel(channel_UUID As String) As Boolean
        Dim returnValue As Boolean = False
        Dim parmsList() As String = {"sConnectToken", "channel_UUID"}
        Dim valuesList() As String = {_connectToken.GetSqlAuthenticationConnectionString(), channel_UUID}

        Try
            Dim returnString As String
            Dim request_xml As XmlDocument = buildInterfaceReqXML("belmemex_interface", "removeMsgByChannel", parmsList, valuesList)
            ' With web services the request goes through _ISOAP together with the connection
            ' string. Otherwise it goes straight to _PDS. Both paths yield XML whose InnerXml is
            ' checked.
            If _connectToken.isWebServices Then
                returnString = _ISOAP.runSoapInterface("removeMsgByChannel", request_xml,, _connectToken.GetSqlAuthenticationConnectionString()).InnerXml
            Else
                returnString = _PDS.removeMsgByChannel(request_xml).InnerXml
            End If

            ' Returns True only once both checks return without an exception. Any exception from
            ' building, sending or checking gives False, with no logging.
            checkForWebServicesReturnValues(returnString)
            checkReturnStatus(returnString)
            returnValue = True
        Catch e As Exception
            returnValue = False
        End Try

        Return returnValue
    End Function

#Region "SCM Template"

    ''' <summary>
    ''' Reuses the getSCM request with structure_only "1" and count_only "0", and passes no
    ''' row_count.
    ''' </summary>
    Function getSCMTemplate() As DataSet
        Dim returnDataSet As DataSet = Nothing
        Dim parmsList() As String = {"sConnectToken", "structure_only", "count_only"}
        Dim valuesList() As String = {_connectToken.GetSqlAuthenticationConnectionString(), "1", "0"}
        Try
            returnDataSet = getList("getSCM", parmsList, valuesList)
        Catch e As Exception
            Debug.DisplayError(e, "Error pdo 19861")

        End Try
        Return returnDataSet
    End Function

    ''' <summary>
    ''' Filters are sent as given, with empty strings for unused ones. Failures are logged and the
    ''' method returns Nothing.
    ''' </summary>
    Function getSCM(Optional ByVal scm_serial_number As String = "",
                    Optional ByVal scm_model_name As String = "",
                    Optional ByVal scm_model_number As String = "",
                    Optional ByVal scm_physical_type As String = "",
                    Optional ByVal slot As String = "",
                    Optional ByVal count_only As Boolean = False,
                    Optional ByRef row_count As String = "") As DataSet

        Dim returnDataSet As DataSet = Nothing
        Dim parmsList() As String = {"sConnectToken", "scm_serial_number", "scm_model_name", "scm_physical_type", "slot", "count_only"}
        Dim valuesList() As String = {_connectToken.GetSqlAuthenticationConnectionString(), scm_serial_number, scm_model_name, scm_physical_type, slot, convertCountOnly(count_only)}
        Try
            returnDataSet = getList("getSCM", parmsList, valuesList, row_count)
        Catch e As Exception
            Debug.DisplayError(e, "Error pdo 19889")

        End Try
        Return returnDataSet
    End Function


    ''' <summary>
    ''' Same getSCM request as getSCM, but filtered only by floating_scms set to "1".
    ''' </summary>
    Function getFloatingSCMs(Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Dim returnDataSet As DataSet = Nothing
        Dim parmsList() As String = {"sConnectToken", "floating_scms", "count_only"}
        Dim valuesList() As String = {_connectToken.GetSqlAuthenticationConnectionString(), "1", convertCountOnly(count_only)}

        Try
            returnDataSet = getList("getSCM", parmsList, valuesList, row_count)

        Catch e As Exception
            Debug.DisplayError(e, "Error pdo 19889")
        End Try

        Return returnDataSet

    End Function

    ''' <summary>
    ''' Uses processGetObjectRequest like the rethrowing readers above, but logs the failure and
    ''' returns Nothing instead.
    ''' </summary>
    Function getSCMOnEAM(Optional ByVal eam_uuid As String = "", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Dim returnDataSet As DataSet = Nothing
        Dim parmsList() As String = {"sConnectToken", "eam_uuid", "count_only"}
        Dim valuesList() As String = {_connectToken.GetSqlAuthenticationConnectionString(), eam_uuid, convertCountOnly(count_only)}

        Try
            returnDataSet = processGetObjectRequest("getSCMOnEAM", parmsList, valuesList, row_count)
        Catch e As Exception
            Debug.DisplayError(e, "Error pdo 21051")
        End Try
        Return returnDataSet
    End Function

    ''' <summary>
    ''' Has its own request name instead of reusing getSCMOnEAM, with structure_only fixed to "1".
    ''' </summary>
    Function getSCMOnEAMTemplate() As DataSet
        Dim returnDataSet As DataSet = Nothing
        Dim parmsList() As String = {"sConnectToken", "structure_only", "count_only"}
        Dim valuesList() As String = {_connectToken.GetSqlAuthenticationConnectionString(), "1", "0"}
        Try
            returnDataSet = getList("getSCMOnEAMTemplate", parmsList, valuesList)
        Catch e As Exception
            Debug.DisplayError(e, "Error pdo 19906")

        End Try

        Return returnDataSet
    End Function

    ''' <summary>
    ''' Renames only the dataset, then forwards site_code to insertIntoDB. Any exception yields
    ''' False.
    ''' </summary>
    Function createSCM(ByRef incoming_dataset As DataSet, Optional ByRef return_dataset As DataSet = Nothing, Optional ByVal site_code As String = "") As Boolean
        Dim returnValue As Boolean = False
        Try
            incoming_dataset.DataSetName = "insert_scm"
            returnValue = insertIntoDB("createSCM", incoming_dataset, return_dataset,,, True, 1, site_code)
        Catch e As Exception
            returnValue = False
        End Try

        Return returnValue
    End Function

    ''' <summary>
    ''' Renames both the dataset and its first table; a dataset with no tables throws and returns
    ''' False. The request name equals the new dataset name.
    ''' </summary>
    Function createSCMOnEAM(ByRef incoming_dataset As DataSet, Optional ByRef return_dataset As DataSet = Nothing, Optional ByVal site_code As String = "") As Boolean
        Dim returnValue As Boolean = False
        Try
            incoming_dataset.DataSetName = "insert_scm_on_eam"
            incoming_dataset.Tables(0).TableName = "scm_on_eam"
            returnValue = insertIntoDB("insert_scm_on_eam", incoming_dataset, return_dataset,,, True, 1, site_code)
        Catch e As Exception
            returnValue = False
        End Try

        Return returnValue

    End Function

#End Region
#Region "Correction Information"

    ''' <summary>
    ''' Same rename-and-insert pattern as createSCM, under its own dataset and request names.
    ''' </summary>
    Function createSCMCorrectionInfo(ByRef incoming_dataset As DataSet, Optional ByRef return_dataset As DataSet = Nothing, Optional ByVal site_code As String = "") As Boolean
        Dim returnValue As Boolean = False
        Try
            incoming_dataset.DataSetName = "insert_scm_correction_info"
            returnValue = insertIntoDB("createSCMCorrectionInfo", incoming_dataset, return_dataset,,, True, 1, site_code)
        Catch e As Exception
            returnValue = False
        End Try

        Return returnValue
    End Function

#End Region ' Correction Information

#End Region

End Class

End Namespace
