' Wraps named database requests for EAC, EAM, schedule, channel, asset and SCM records as methods
' of the PDL partial class. Every read builds two arrays, parameter names and string values, with
' the connection string from _connectToken first. It hands them to processGetObjectRequest or
' getList along with a ByRef row_count, and some results then have their data_value column
' decoded. Writes take a DataSet, either renaming it and its first table or extracting modified
' rows with GetChanges, sometimes encode data_value, and pass it to insertIntoDB, updateDB or
' removeFromDB under a request name. Error handling differs by method: some rethrow, some report
' through Debug.DisplayError and return Nothing or False, and most create and edit methods discard
' the exception and return False.
Imports belmemex.util

Namespace PDL.belmemex.pdl
    Partial Public Class PDL
        Implements System.ICloneable
        ''' <summary>
        ''' Sends eac_uuid and eam_uuid with the getEACScheduleOnEAMList request. An empty eam_uuid
        ''' is still sent as an empty string rather than left out. row_count is ByRef and is handed
        ''' on to processGetObjectRequest, so a count written there reaches the caller. Exceptions
        ''' propagate to the caller.
        ''' </summary>
        Public Function getEACScheduleOnEAMList(eac_uuid As String, Optional eam_uuid As String = "", Optional count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
            Try
                Dim parameterNames() As String = {"sConnectToken", "eac_uuid", "eam_uuid", "count_only"}
                ' Values are paired with parameterNames by position, so a name added without a
                ' value at the same index shifts every later pairing.
                Dim parameterValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), eac_uuid, eam_uuid, convertCountOnly(count_only)}
                getEACScheduleOnEAMList = processGetObjectRequest("getEACScheduleOnEAMList", parameterNames, parameterValues, row_count, Nothing, "")
                ' The result is assigned before decoding, so the decode works on the DataSet the
                ' caller receives. Schedule readers pass the table name q_belmemex_eam_schedule
                ' here, where the other readers in this file pass an empty string.
                unicodeDecodeDataColumn(getEACScheduleOnEAMList, "data_value", "q_belmemex_eam_schedule")
            Catch ex As Exception
                Throw (ex)
            End Try
        End Function
        ''' <summary>
        ''' Sends the same request name as getEACScheduleOnEAMList but replaces the eac_uuid and
        ''' eam_uuid pair with sched_config_uuid_list. The two methods differ only in the parameters
        ''' supplied.
        ''' </summary>
        Public Function getEACScheduleOnEAMListByConfigUUID(sched_config_uuid_list As String, Optional count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
            Try
                Dim parameterNames() As String = {"sConnectToken", "sched_config_uuid_list", "count_only"}
                Dim parameterValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), sched_config_uuid_list, convertCountOnly(count_only)}
                getEACScheduleOnEAMListByConfigUUID = processGetObjectRequest("getEACScheduleOnEAMList", parameterNames, parameterValues, row_count, Nothing, "")
                unicodeDecodeDataColumn(getEACScheduleOnEAMListByConfigUUID, "data_value", "q_belmemex_eam_schedule")
            Catch ex As Exception
                Throw (ex)
            End Try
        End Function
        ''' <summary>
        ''' GetChanges(DataRowState.Modified) returns a copy holding only modified rows, so added or
        ''' deleted rows are not sent, and it returns Nothing when no row is modified. It runs
        ''' before the Try, so a Nothing incoming_dataset raises an exception to the caller instead
        ''' of producing False.
        ''' </summary>
        Public Function editEAMSchedule(incoming_dataset As DataSet, Optional selected_site As String = "", Optional update_last_updated_field As Boolean = True) As Boolean
            Dim blnResult As Boolean = False
            'need to unicode the variables that are typed in
            Dim edited_eam_schedule_dataset As DataSet = incoming_dataset.GetChanges(DataRowState.Modified)

            Try
                ' Encoding runs on the GetChanges copy, so the caller's incoming_dataset keeps its
                ' unencoded data_value text.
                unicodeEncodeDataColumn(edited_eam_schedule_dataset, "data_value", "")
                ' selected_site and update_last_updated_field are forwarded unchanged; callers may
                ' pass False here, where editEAMScheduleTemplateList always passes True.
                updateDB("editEAMSchedule", edited_eam_schedule_dataset, update_last_updated_field, False, selected_site, True)
                blnResult = True
            Catch ex As Exception
                ' Any failure in encoding or updating is reported only as False; the exception
                ' itself is discarded.
                blnResult = False
            End Try
            editEAMSchedule = blnResult
        End Function
        ''' <summary>
        ''' Follows the same steps as editEAMSchedule and differs only in the request name passed to
        ''' updateDB.
        ''' </summary>
        Public Function editEAMScheduleConfiguration(incoming_dataset As DataSet, Optional selected_site As String = "", Optional update_last_updated_field As Boolean = True) As Boolean
            Dim blnResult As Boolean = False
            'need to unicode the variables that are typed in
            Dim edited_eam_schedule_dataset As DataSet = incoming_dataset.GetChanges(DataRowState.Modified)

            Try
                unicodeEncodeDataColumn(edited_eam_schedule_dataset, "data_value", "")
                updateDB("editEAMScheduleConfiguration", edited_eam_schedule_dataset, update_last_updated_field, False, selected_site, True)
                blnResult = True
            Catch ex As Exception
                blnResult = False
            End Try
            editEAMScheduleConfiguration = blnResult
        End Function

        ''' <summary>
        ''' Both Boolean flags go through convertCountOnly, so structure_only is sent in the same
        ''' string form as count_only. The parameter arrays are built outside the Try, so a failure
        ''' reading the connection string reaches the caller directly, and failures inside are
        ''' rethrown too.
        ''' </summary>
        Public Function getEAMScheduleTemplateList(Optional sched_config_template_UUID As String = "",
                                                      Optional structure_only As Boolean = False,
                                                      Optional count_only As Boolean = False,
                                                      Optional ByRef row_count As String = "") As DataSet
            Dim returnDataSet As DataSet
            Dim parameterNames() As String = {"sConnectToken", "sched_config_template_UUID", "structure_only", "count_only"}
            Dim parameterValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), sched_config_template_UUID, convertCountOnly(structure_only), convertCountOnly(count_only)}
            Try
                returnDataSet = New DataSet
                returnDataSet = getList("getEAMScheduleTemplateList", parameterNames, parameterValues, row_count, Nothing, "")

                ' Decodes data_value before the DataSet is handed back, so callers see decoded
                ' text.
                unicodeDecodeDataColumn(returnDataSet, "data_value", "")
                getEAMScheduleTemplateList = returnDataSet
            Catch ex As Exception
                Throw (ex)
            End Try
        End Function
        ''' <summary>
        ''' Works like editEAMSchedule, except that update_last_updated_field is always True instead
        ''' of chosen by the caller.
        ''' </summary>
        Public Function editEAMScheduleTemplateList(incoming_dataset As DataSet, Optional selected_site As String = "") As Boolean
            Dim blnResult As Boolean = False
            'need to unicode the variables that are typed in
            Dim edited_eam_schedule_template_list_dataset As DataSet = incoming_dataset.GetChanges(DataRowState.Modified)
            Try
                unicodeEncodeDataColumn(edited_eam_schedule_template_list_dataset, "data_value", "")
                updateDB("editEAMScheduleTemplateList", edited_eam_schedule_template_list_dataset, True, False, selected_site, True)
                blnResult = True
            Catch ex As Exception
                blnResult = False
            End Try
            editEAMScheduleTemplateList = blnResult
        End Function
        ''' <summary>
        ''' Passes the dataset unchanged to removeFromDB and returns its result. On an exception it
        ''' shows the error through Debug.DisplayError with its own code and returns False. The
        ''' ByRef parameter is not reassigned here.
        ''' </summary>
        Public Function removeEAMScheduleTemplate(ByRef eam_schedule_dataset As DataSet) As Boolean
            Dim blnResult As Boolean = False
            Try
                blnResult = removeFromDB("removeEAMScheduleTemplate", eam_schedule_dataset)
            Catch ex As Exception
                Call Debug.DisplayError(ex, "Error pdo 19130")
                blnResult = False
            End Try
            removeEAMScheduleTemplate = blnResult
        End Function

        ''' <summary>
        ''' DataSetName is set on the caller's own DataSet object, so the rename stays after the
        ''' call returns. return_dataset is ByRef and passes through to insertIntoDB, which can hand
        ''' a DataSet back to the caller that way.
        ''' </summary>
        Public Function createEAMScheduleTemplate(incoming_dataset As DataSet, Optional ByRef return_dataset As DataSet = Nothing) As Boolean
            Dim blnResult As Boolean = False
            Try
                incoming_dataset.DataSetName = "insert_eam_schedule_template"
                unicodeEncodeDataColumn(incoming_dataset, "data_value", "")
                ' Unlike the EAC and EAM creators, this insert leaves the first table's name as it
                ' is and uses a request name different from the DataSetName.
                blnResult = insertIntoDB("createEAMScheduleTemplate", incoming_dataset, return_dataset, "", "", True, 1, "")
            Catch ex As Exception
                blnResult = False
            End Try
            createEAMScheduleTemplate = blnResult
        End Function
        ''' <summary>
        ''' Sends structure_only as the literal "1" and a literal empty row_count, so no count can
        ''' come back to the caller. On failure it displays the error and returns Nothing, so
        ''' callers must check for Nothing.
        ''' </summary>
        Public Function getEACTemplate() As DataSet
            getEACTemplate = Nothing

            Dim parameterNames() As String = {"sConnectToken", "structure_only"}
            Dim parameterValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), "1"}

            Try
                getEACTemplate = getList("getEACTemplate", parameterNames, parameterValues, "", Nothing, "")
            Catch ex As Exception
                Call Debug.DisplayError(ex, "Error pdo 19875")
            End Try

        End Function
        ''' <summary>
        ''' Renames both the DataSet and its first table before inserting, and the request name
        ''' matches the DataSetName. A DataSet with no tables fails at Tables(0), and that error is
        ''' caught and turned into False.
        ''' </summary>
        Public Function createEACTaskPackage(ByRef incoming_dataset As DataSet, Optional ByRef return_dataset As DataSet = Nothing) As Boolean
            Dim blnResult As Boolean = False
            Try
                incoming_dataset.DataSetName = "insert_eac_task_package"
                incoming_dataset.Tables(0).TableName = "eac_task_package"
                ' This creator encodes data_value before inserting; createEAC, createEACOnSite,
                ' createEAM and createMultipleEAM do not.
                unicodeEncodeDataColumn(incoming_dataset, "data_value", "")
                blnResult = insertIntoDB("insert_eac_task_package", incoming_dataset, return_dataset, "", "", True, 1, "")
            Catch ex As Exception
                blnResult = False
            End Try
            createEACTaskPackage = blnResult
        End Function
        ''' <summary>
        ''' Same pattern as removeEAMScheduleTemplate: returns removeFromDB's result, or shows the
        ''' error and returns False.
        ''' </summary>
        Public Function removeEACTaskPackage(ByRef eac_task_package_dataset As DataSet) As Boolean
            Dim blnResult As Boolean = False
            Try
                blnResult = removeFromDB("removeEACTaskPackage", eac_task_package_dataset)
            Catch ex As Exception
                Call Debug.DisplayError(ex, "Error pdo 18496")
                blnResult = False
            End Try
            removeEACTaskPackage = blnResult
        End Function
        ''' <summary>
        ''' Renames the DataSet and its first table to match the insert_eac request and inserts
        ''' without encoding data_value. Any exception yields False.
        ''' </summary>
        Public Function createEAC(ByRef incoming_dataset As DataSet, Optional ByRef return_dataset As DataSet = Nothing) As Boolean
            Dim blnResult As Boolean = False
            Try
                incoming_dataset.DataSetName = "insert_eac"
                incoming_dataset.Tables(0).TableName = "eac"
                blnResult = insertIntoDB("insert_eac", incoming_dataset, return_dataset, "", "", True, 1, "")
            Catch ex As Exception
                blnResult = False
            End Try
            createEAC = blnResult
        End Function
        ''' <summary>
        ''' Sends only rows in the Modified state, without encoding, and passes False where the
        ''' schedule editors pass update_last_updated_field. GetChanges runs before the Try, so a
        ''' Nothing eac_dataset throws to the caller.
        ''' </summary>
        Public Function editEAC(ByRef eac_dataset As DataSet, Optional selected_site As String = "") As Boolean
            Dim blnResult As Boolean = False

            Dim edited_eac_dataset As DataSet = eac_dataset.GetChanges(DataRowState.Modified)

            Try
                ' A failure inside updateDB is caught below and reported only as False.
                updateDB("editEAC", edited_eac_dataset, False, False, selected_site, True)
                blnResult = True
            Catch ex As Exception
                blnResult = False
            End Try
            editEAC = blnResult
        End Function
        ''' <summary>
        ''' Same shape as getEACTemplate: structure is requested with "1", no count comes back, and
        ''' Nothing is returned on failure.
        ''' </summary>
        Public Function getEACOnSiteTemplate() As DataSet
            getEACOnSiteTemplate = Nothing

            Dim parameterNames() As String = {"sConnectToken", "structure_only"}
            Dim parameterValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), "1"}

            Try
                getEACOnSiteTemplate = getList("getEACOnSiteTemplate", parameterNames, parameterValues, "", Nothing, "")
            Catch ex As Exception
                Call Debug.DisplayError(ex, "Error pdo 19961")
            End Try

        End Function
        ''' <summary>
        ''' belmemex_as_type_id is sent as given and is empty by default. The result is assigned
        ''' before decoding, so if decoding throws, the Catch shows the error but the fetched
        ''' DataSet is still returned rather than Nothing.
        ''' </summary>
        Public Function getChannelAssetAssignmentsOnEAM(eam_uuid As String, Optional belmemex_as_type_id As String = "", Optional count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
            getChannelAssetAssignmentsOnEAM = Nothing

            Dim parameterNames() As String = {"sConnectToken", "eam_UUID", "belmemex_as_type_id", "count_only"}
            Dim parameterValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), eam_uuid, belmemex_as_type_id, convertCountOnly(count_only)}

            Try
                getChannelAssetAssignmentsOnEAM = getList("getChannelAssetAssignmentsOnEAM", parameterNames, parameterValues, row_count, Nothing, "")
                unicodeDecodeDataColumn(getChannelAssetAssignmentsOnEAM, "data_value", "")
            Catch ex As Exception
                Call Debug.DisplayError(ex, "Error pdo 19977")
            End Try
        End Function
        Public Function getChannelAssetAssignmentsOnSegment(segment_uuid As String, Optional belmemex_as_type_id As String = "", Optional count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
            getChannelAssetAssignmentsOnSegment = Nothing

            Dim parameterNames() As String = {"sConnectToken", "segment_uuid", "belmemex_as_type_id", "count_only"}
            Dim parameterValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), segment_uuid, belmemex_as_type_id, convertCountOnly(count_only)}

            Try
                ' Sends segment_uuid under the getChannelAssetAssignmentsOnEAM request name, so
                ' segment and EAM lookups share one request and differ only in the parameter
                ' supplied.
                getChannelAssetAssignmentsOnSegment = getList("getChannelAssetAssignmentsOnEAM", parameterNames, parameterValues, row_count, Nothing, "")
                unicodeDecodeDataColumn(getChannelAssetAssignmentsOnSegment, "data_value", "")
            Catch ex As Exception
                Call Debug.DisplayError(ex, "Error pdo 20759")
            End Try
        End Function
        ''' <summary>
        ''' Returns the rows without decoding data_value. On failure it shows the error and returns
        ''' Nothing.
        ''' </summary>
        Public Function getEAMAssignments(eam_uuid As String, Optional channel_uuid As String = "", Optional count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
            getEAMAssignments = Nothing

            Dim parameterNames() As String = {"sConnectToken", "eam_uuid", "channel_uuid", "count_only"}
            Dim parameterValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), eam_uuid, channel_uuid, convertCountOnly(count_only)}

            Try
                getEAMAssignments = getList("getEAMAssignments", parameterNames, parameterValues, row_count, Nothing, "")
            Catch ex As Exception
                Call Debug.DisplayError(ex, "Error pdo 20940")
            End Try
        End Function
        ''' <summary>
        ''' Sends only eam_UUID and count_only after the connection string. On failure it shows the
        ''' error and returns Nothing.
        ''' </summary>
        Public Function getSCMInfoOnEAM(eam_uuid As String, Optional count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
            getSCMInfoOnEAM = Nothing

            Dim parameterNames() As String = {"sConnectToken", "eam_UUID", "count_only"}
            Dim parameterValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), eam_uuid, convertCountOnly(count_only)}

            Try
                getSCMInfoOnEAM = getList("getSCMInfoOnEAM", parameterNames, parameterValues, row_count, Nothing, "")
            Catch ex As Exception
                Call Debug.DisplayError(ex, "Error pdo 20006")
            End Try
        End Function
        ''' <summary>
        ''' All three identifiers default to empty and are sent even when empty. This method uses
        ''' processGetObjectRequest and rethrows, unlike the getList readers around it that return
        ''' Nothing on failure.
        ''' </summary>
        Public Function getChannelEAMInfo(Optional eam_uuid As String = "", Optional channel_uuid As String = "", Optional asset_uuid As String = "", Optional count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
            Try
                Dim parameterNames() As String = {"sConnectToken", "eam_uuid", "channel_uuid", "asset_uuid", "count_only"}
                Dim parameterValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), eam_uuid, channel_uuid, asset_uuid, convertCountOnly(count_only)}
                getChannelEAMInfo = processGetObjectRequest("getChannelEAMInfo", parameterNames, parameterValues, row_count, Nothing, "")
            Catch ex As Exception
                Throw (ex)
            End Try
        End Function
        ''' <summary>
        ''' Keyed by eam_uuid alone. Errors from processGetObjectRequest propagate to the caller.
        ''' </summary>
        Public Function getSCMCorrectionsTemplate(eam_uuid As String, Optional count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
            Try
                Dim parameterNames() As String = {"sConnectToken", "eam_uuid", "count_only"}
                Dim parameterValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), eam_uuid, convertCountOnly(count_only)}
                getSCMCorrectionsTemplate = processGetObjectRequest("getSCMCorrectionsTemplate", parameterNames, parameterValues, row_count, Nothing, "")
            Catch ex As Exception
                Throw (ex)
            End Try
        End Function
        ''' <summary>
        ''' Uses getList but rethrows instead of displaying the error, so callers receive the
        ''' exception rather than Nothing.
        ''' </summary>
        Public Function getSCMCorrections(Optional eac_uuid As String = "", Optional eam_uuid As String = "", Optional scm_serial_number As String = "", Optional count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
            Try
                Dim parameterNames() As String = {"sConnectToken", "eac_uuid", "eam_uuid", "scm_serial_number", "count_only"}
                Dim parameterValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), eac_uuid, eam_uuid, scm_serial_number, convertCountOnly(count_only)}
                getSCMCorrections = getList("getSCMCorrections", parameterNames, parameterValues, row_count, Nothing, "")
            Catch ex As Exception
                Throw (ex)
            End Try
        End Function
        ''' <summary>
        ''' When the first table has no rows, removeFromDB is not called and the function ends
        ''' without a Return, which yields the Boolean default False. Callers therefore cannot tell
        ''' an empty request from a False returned by removeFromDB. A DataSet with no tables, or a
        ''' Nothing argument, throws, and the exception is rethrown.
        ''' </summary>
        Public Function removeSCM(scm_dataset As DataSet) As Boolean
            Try
                If scm_dataset.Tables(0).Rows.Count > 0 Then
                    Return removeFromDB("removeSCM", scm_dataset)
                End If
            Catch ex As Exception
                Throw (ex)
            End Try
        End Function
        ''' <summary>
        ''' Same empty-table rule as removeSCM: with no rows it returns False without calling
        ''' removeFromDB.
        ''' </summary>
        Public Function removeSCMOnEAM(scm_on_eam_dataset As DataSet) As Boolean
            Try
                If scm_on_eam_dataset.Tables(0).Rows.Count > 0 Then
                    Return removeFromDB("removeSCMOnEAM", scm_on_eam_dataset)
                End If
            Catch ex As Exception
                Throw (ex)
            End Try
        End Function
        ''' <summary>
        ''' Same empty-table rule as removeSCM; the ByRef parameter is not reassigned.
        ''' </summary>
        Public Function removeSCMCorrections(ByRef scm_corrections_dataset As DataSet) As Boolean
            Try
                If scm_corrections_dataset.Tables(0).Rows.Count > 0 Then
                    Return removeFromDB("removeSCMCorrections", scm_corrections_dataset)
                End If
            Catch ex As Exception
                Throw (ex)
            End Try
        End Function
        ''' <summary>
        ''' Same pattern as editEAC: only modified rows are sent, without encoding. A Nothing
        ''' argument throws before the Try, and a failure inside updateDB becomes False.
        ''' </summary>
        Public Function editSCMCorrections(ByRef scm_correction_dataset As DataSet, Optional selected_site As String = "") As Boolean
            Dim blnResult As Boolean = False
            Dim edited_SCMCorrection_dataset As DataSet = scm_correction_dataset.GetChanges(DataRowState.Modified)

            Try
                updateDB("editSCMCorrections", edited_SCMCorrection_dataset, False, False, selected_site, True)
                blnResult = True
            Catch ex As Exception
                blnResult = False
            End Try
            editSCMCorrections = blnResult
        End Function
        ''' <summary>
        ''' On failure it shows the error and returns Nothing, so callers must check for Nothing
        ''' before reading tables.
        ''' </summary>
        Public Function getChannelsOnEAC(eac_uuid As String, Optional count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
            getChannelsOnEAC = Nothing

            Dim parameterNames() As String = {"sConnectToken", "eac_uuid", "count_only"}
            Dim parameterValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), eac_uuid, convertCountOnly(count_only)}

            Try
                getChannelsOnEAC = getList("getChannelsOnEAC", parameterNames, parameterValues, row_count, Nothing, "")
            Catch ex As Exception
                Call Debug.DisplayError(ex, "Error pdo 18880")
            End Try
        End Function
        ''' <summary>
        ''' Unlike getChannelAssetAssignmentsOnSegment, this uses its own request name,
        ''' getChannelsOnSegment.
        ''' </summary>
        Public Function getChannelsOnSegment(segment_uuid As String, Optional count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
            getChannelsOnSegment = Nothing

            Dim parameterNames() As String = {"sConnectToken", "segment_uuid", "count_only"}
            Dim parameterValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), segment_uuid, convertCountOnly(count_only)}

            Try
                getChannelsOnSegment = getList("getChannelsOnSegment", parameterNames, parameterValues, row_count, Nothing, "")
            Catch ex As Exception
                Call Debug.DisplayError(ex, "Error pdo 20070")
            End Try
        End Function
        ''' <summary>
        ''' Renames the DataSet and its first table to match the insert_eac_on_site request and
        ''' inserts without encoding. Any exception yields False.
        ''' </summary>
        Public Function createEACOnSite(ByRef incoming_dataset As DataSet, Optional ByRef return_dataset As DataSet = Nothing) As Boolean
            Dim blnResult As Boolean = False
            Try
                incoming_dataset.DataSetName = "insert_eac_on_site"
                incoming_dataset.Tables(0).TableName = "eac_on_site"
                blnResult = insertIntoDB("insert_eac_on_site", incoming_dataset, return_dataset, "", "", True, 1, "")
            Catch ex As Exception
                blnResult = False
            End Try
            createEACOnSite = blnResult
        End Function
        ''' <summary>
        ''' Renames the DataSet and its first table to match the insert_eam request. A DataSet with
        ''' no tables fails at Tables(0) and returns False.
        ''' </summary>
        Public Function createEAM(ByRef incoming_dataset As DataSet, Optional ByRef return_dataset As DataSet = Nothing) As Boolean
            Dim blnResult As Boolean = False
            Try
                incoming_dataset.DataSetName = "insert_eam"
                incoming_dataset.Tables(0).TableName = "eam"
                blnResult = insertIntoDB("insert_eam", incoming_dataset, return_dataset, "", "", True, 1, "")
            Catch ex As Exception
                blnResult = False
            End Try
            createEAM = blnResult
        End Function
        ''' <summary>
        ''' Uses the same table name, eam, as createEAM but a different DataSetName and request
        ''' name. The whole DataSet goes to insertIntoDB in one call.
        ''' </summary>
        Public Function createMultipleEAM(ByRef incoming_dataSet As DataSet, Optional ByRef return_dataset As DataSet = Nothing) As Boolean
            Dim blnResult As Boolean = False
            Try
                incoming_dataSet.DataSetName = "insert_multiple_eam"
                incoming_dataSet.Tables(0).TableName = "eam"
                blnResult = insertIntoDB("insert_multiple_eam", incoming_dataSet, return_dataset, "", "", True, 1, "")
            Catch ex As Exception
                blnResult = False
            End Try
            createMultipleEAM = blnResult
        End Function
        ''' <summary>
        ''' Same pattern as editEAC, using the editEAM request name and passing False for the
        ''' last-updated flag.
        ''' </summary>
        Public Function editEAM(ByRef eam_dataset As DataSet, Optional selected_site As String = "") As Boolean
            Dim blnResult As Boolean = False

            Dim edited_eam_dataset As DataSet = eam_dataset.GetChanges(DataRowState.Modified)

            Try
                updateDB("editEAM", edited_eam_dataset, False, False, selected_site, True)
                blnResult = True
            Catch ex As Exception
                blnResult = False
            End Try
            editEAM = blnResult
        End Function
        ''' <summary>
        ''' Same shape as getEACTemplate: structure is requested with "1", no count comes back, and
        ''' Nothing is returned on failure.
        ''' </summary>
        Public Function getEAMOnSegmentTemplate() As DataSet
            getEAMOnSegmentTemplate = Nothing

            Dim parameterNames() As String = {"sConnectToken", "structure_only"}
            Dim parameterValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), "1"}

            Try
                getEAMOnSegmentTemplate = getList("getEAMOnSegmentTemplate", parameterNames, parameterValues, "", Nothing, "")
            Catch ex As Exception
                Call Debug.DisplayError(ex, "Error pdo 20256")
            End Try

        End Function
        ''' <summary>
        ''' Sends eam_UUID and count_only alongside the connection string. On failure it shows the
        ''' error and returns Nothing.
        ''' </summary>
        Public Function getAssetOnEAM(Optional eam_UUID As String = "", Optional segment_site As String = "", Optional sement_id As String = "", Optional count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
            getAssetOnEAM = Nothing

            Dim parameterNames() As String = {"sConnectToken", "eam_UUID", "count_only"}
            Dim parameterValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), eam_UUID, convertCountOnly(count_only)}

            Try
                getAssetOnEAM = getList("getAssetOnEAM", parameterNames, parameterValues, row_count, Nothing, "")
            Catch ex As Exception
                Call Debug.DisplayError(ex, "Error pdo 20284")
            End Try

        End Function
        ''' <summary>
        ''' asset_uuid_list is sent as one string exactly as the caller formats it. exclude_null
        ''' goes through convertCountOnly in the same way as count_only.
        ''' </summary>
        Public Function getEAMsLinkedToAssets(Optional asset_uuid_list As String = "", Optional exclude_null As Boolean = False, Optional count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
            getEAMsLinkedToAssets = Nothing

            Dim parameterNames() As String = {"sConnectToken", "asset_uuid_list", "exclude_null", "count_only"}
            Dim parameterValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), asset_uuid_list, convertCountOnly(exclude_null), convertCountOnly(count_only)}

            Try
                ' The request name is getEAMLinkedToAssets, which differs from this method's name,
                ' so a search for the method name will not find the request.
                getEAMsLinkedToAssets = getList("getEAMLinkedToAssets", parameterNames, parameterValues, row_count, Nothing, "")
            Catch ex As Exception
                Call Debug.DisplayError(ex, "Error pdo 21112")
            End Try

        End Function
        ''' <summary>
        ''' Both filters default to empty and are always sent. On failure it shows the error and
        ''' returns Nothing.
        ''' </summary>
        Public Function getEAMOnSegment(Optional segment_uuid As String = "", Optional eam_UUID As String = "", Optional count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
            getEAMOnSegment = Nothing

            Dim parameterNames() As String = {"sConnectToken", "segment_uuid", "eam_UUID", "count_only"}
            Dim parameterValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), segment_uuid, eam_UUID, convertCountOnly(count_only)}

            Try
                getEAMOnSegment = getList("getEAMOnSegment", parameterNames, parameterValues, row_count, Nothing, "")
            Catch ex As Exception
                Call Debug.DisplayError(ex, "Error pdo 20306")
            End Try

        End Function
    End Class
End Namespace
