Imports System.Xml
Imports belmemex.util

Namespace PDL.belmemex.pdl
Partial Public Class PDL
	Implements ICloneable

    ''' <summary>
    ''' returns BelmeMex app test data grouped by test number as a result of a criteria search.
    ''' </summary>
    ''' <param name="asset_org_site">the ORGSITE of the asset.</param>
    ''' <param name="asset_UUID">the UUID of the machine.</param>
    ''' <param name="belmemex_mloc_type_id">points to BELMEMEX_MLOC_TYPE_ID of Q_BELMEMEX_MLOC table and contains the location of the test</param>
    ''' <param name="belmemex_as_sect_id">points to BELMEMEX_AS_SECT_ID of Q_BELMEMEX_AS_SECT table and contains the sub location of the test</param>
    ''' <param name="test_type_id">BELMEMEX Test Type (in Q_BELMEMEX_TEST_TYPE)</param>
    ''' <param name="min_gmt_event"> in string format="M/d/yyyy hh:mm:ss tt" in GMT time specifying the minimum data date. Data is ordered by gmt_event desending.</param>
    ''' <param name="max_gmt_event"> in string format="M/d/yyyy hh:mm:ss tt" in GMT time specifying the maximum data date</param>
    ''' <returns>belmemex test num data as a Dataset </returns>
    ''' <remarks></remarks>
	Public Function getBelmeMexTestNumData(ByVal asset_org_site As String, ByVal asset_UUID As String, ByVal belmemex_mloc_type_id As String,
                                       ByVal belmemex_as_sect_id As String, ByVal test_type_id As String,
                                       ByVal min_gmt_event As String, Optional ByVal max_gmt_event As String = "", Optional ByVal ws_url As String = "") As DataSet
        ' s_params and s_values are matched by position, so a new parameter needs its value at the
        ' same index. The asset_org_site slot carries an empty string rather than the argument,
        ' and show_all is always "1".
        Dim s_params As String() = {"sConnectToken", "asset_org_site", "asset_UUID", "belmemex_mloc_type_id", "belmemex_as_sect_id", "test_type_id", "min_gmt_event", "max_gmt_event", "show_all"}
        Dim s_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(), _
                                    "", asset_UUID, belmemex_mloc_type_id, belmemex_as_sect_id, test_type_id, min_gmt_event, max_gmt_event, "1"}
		Dim objDataSet As New DataSet
		Try
			' Any failure is returned as Nothing rather than thrown, so callers must test for
			' Nothing before using the result.
			objDataSet = getList("getBelmeMexTestEventNumData", s_params, s_values, "", Nothing, "")
		Catch ex As Exception
			ex.Source = "getBelmeMexTestNumData"
			objDataSet = Nothing
		End Try

		Return objDataSet
    End Function

    ''' <summary>
    ''' returns BelmeMex app test event data headers as a result of a search
    ''' </summary>
    ''' <param name="event_UUID">empty</param>
    ''' <param name="gmt_event">in string format="M/d/yyyy hh:mm:ss tt" in GMT time specifying the alarm date.  * if there are more than one test_uuid given per gmt_event in results , gmt_event get adjusted in server level so that the result set contains only unique gmt_event.</param>
    ''' <param name="asset_UUID">the UUID of the machine.</param>
    ''' <param name="count_only">returns count of the search</param>
    ''' <param name="row_count">returns row count of the search only when count_only = false</param>
    ''' <returns> BelmeMex app test event data headers as a Dataset</returns>
    ''' <remarks></remarks>
    Public Function getBelmeMexTestEvent(Optional event_UUID As String = "", Optional asset_UUID As String = "", Optional gmt_event As String = "", Optional get_on_demand_test_only As Boolean = False, Optional count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet

        Dim s_params As String() = {"sConnectToken", "UUID", "asset_UUID", "gmt_event", "get_on_demand_test_only", "count_only"}
        ' The Boolean get_on_demand_test_only goes through the same string conversion as
        ' count_only.
        Dim s_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(), event_UUID, asset_UUID, gmt_event, convertCountOnly(get_on_demand_test_only), convertCountOnly(count_only)}

        Dim objDataSet As New DataSet
        Try
            objDataSet = getList("getBelmeMexTestEvent", s_params, s_values, row_count, Nothing, "")
        Catch ex As Exception
            ex.Source = "getBelmeMexTestEvent"
            objDataSet = Nothing
        End Try
        Return objDataSet

    End Function

    ''' <summary>
    ''' get a list of BelmeMex head level data using AGENT_UUID as the search criteria
    ''' </summary>
    ''' <param name="org_agent_site">the ORGSITE of the agent</param>
    ''' <param name="agent_uuid">the AGENT_UUID of the new asset</param>
    ''' <param name="count_only">returns count of the search</param>
    ''' <param name="row_count">returns row count of the search only when count_only = false</param>
    ''' <returns>BelmeMex head level data as a Dataset</returns>
    ''' <remarks></remarks>
    Public Function getBelmeMexTestEventByAgent(ByVal org_agent_site As String, ByVal agent_uuid As String, _
                                optional get_on_demand_test_only As Boolean=false, optional count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Dim s_params As String() = {"sConnectToken", "org_agent_site", "agent_uuid", "get_on_demand_test_only", "count_only"}
        ' org_agent_site is sent as an empty string, so only agent_uuid and the two flags narrow
        ' the search.
        Dim s_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(), "", agent_uuid, convertCountOnly(get_on_demand_test_only), convertCountOnly(count_only)}
        Dim objDataSet As New DataSet
        Try
            ' This uses the same service method as getBelmeMexTestEvent and differs only in the
            ' parameters sent. Failures come back as Nothing.
            objDataSet = getList("getBelmeMexTestEvent", s_params, s_values, row_count, Nothing, "")
        Catch ex As Exception
            ex.Source = "getBelmeMexTestEvent"
            objDataSet = Nothing
        End Try
        Return objDataSet

    End Function
    ''' <summary>
    ''' searches the test date of a BelmeMex test less than the maximum test date 
    ''' </summary>
    ''' <param name="maximum_test_date">in string format="M/d/yyyy hh:mm:ss tt" the gmt test date in GMT format which the test event date is searched against</param>
    ''' <param name="count_only">returns count of the search</param>
    ''' <param name="row_count">returns row count of the search only when count_only = false</param>
    ''' <returns>BelmeMex test event data again a criteria search as Dataset</returns>
    ''' <remarks></remarks>
    Public Function getBelmeMexTestEventWithMinimumInfoLessThanMaximumTestDate(ByVal maximum_test_date As String, Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        ' The date goes out under the parameter name max_gmt_alarm, not maximum_test_date.
        Dim s_params As String() = {"sConnectToken", "max_gmt_alarm", "count_only"}
        Dim s_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(), maximum_test_date, convertCountOnly(count_only)}
        Dim objDataSet As New DataSet
        Try
            ' This goes through processGetObjectRequest rather than getList, like
            ' getBelmeMexTestAndScalarEventSummary and getAgentAssignedSitesAndGroups.
            objDataSet = processGetObjectRequest("getBelmeMexTestEventWithMinimumInfoLessThanMaximumTestDate", s_params, s_values, row_count, Nothing, "")
        Catch ex As Exception
            ex.Source = "getBelmeMexTestEventWithMinimumInfoLessThanMaximumTestDate"
            objDataSet = Nothing
        End Try
        Return objDataSet
    End Function
    ''' <summary>
    ''' returns Test and Event(Alarm) data as Dataset, batch processed by gmt_Event based on the asset_uuid and gmt_event.
    ''' </summary>
    ''' <param name="Asset_uuid">The UUID of machine</param>
    ''' <param name="gmt_event">in string format="M/d/yyyy hh:mm:ss tt" in GMT time specifying the alarm date. </param>
    ''' <param name="count_only">returns count of the search</param>
    ''' <param name="row_count">returns row count of the search only when count_only = false</param>
    ''' <returns>Test and Event (Alarm) data as Dataset</returns>
    ''' <remarks></remarks>
    Public Function getBelmeMexTestAndScalarEventSummary(ByVal asset_uuid As String, ByVal gmt_event As String, Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet

        Dim s_params As String() = {"sConnectToken", "asset_UUID", "gmt_event", "count_only"}
        Dim s_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(), asset_uuid, gmt_event, convertCountOnly(count_only)}
        Dim objDataSet As New DataSet
        Try
            ' The service method name differs from this function's name. Failures come back as
            ' Nothing.
            objDataSet = processGetObjectRequest("getTestEventsSummaryByTestEvent", s_params, s_values, row_count, Nothing, "")
        Catch ex As Exception
            ex.Source = "getBelmeMexTestAndScalarEventSummary"
            objDataSet = Nothing
        End Try
        Return objDataSet
    End Function

    ''' <summary>
    ''' returns BelmeMex app TEST header data not already assigned to a task, ordered by gmt_event desending
    ''' </summary>
    ''' <param name="asset_UUID">the UUID of the machine</param>
    ''' <param name="minimum_gmt_event">in string format="M/d/yyyy hh:mm:ss tt" in GMT time specifying the minimum data date . Data is Ordered desending by Gmt_event</param>
    ''' <param name="maximum_gmt_event">in string format="M/d/yyyy hh:mm:ss tt" in GMT time specifying the maximum data date. </param>
    ''' <param name="count_only">returns count of the search</param>
    ''' <param name="row_count">returns row count of the search only when count_only = false</param>
    ''' <returns>BELMEMEX TEST data as Dataset</returns>
	Public Function getBelmeMexTestsListNotInTasks(Optional ByVal asset_UUID As String = "", Optional ByVal minimum_gmt_event As String = "", Optional ByVal maximum_gmt_event As String = "", Optional count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet

        Dim s_params As String() = {"sConnectToken", "asset_UUID", "minimum_gmt_event", "maximum_gmt_event", "count_only"}
        Dim s_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(), asset_UUID, minimum_gmt_event, maximum_gmt_event, convertCountOnly(count_only)}

        Dim objDataSet As New DataSet

        Try
			objDataSet = getList("getBelmeMexTestsListNotInTasks", s_params, s_values, row_count, Nothing, "")
		Catch ex As Exception
			ex.Source = "getBelmeMexTestsListNotInTasks"
			objDataSet = Nothing
		End Try

		Return objDataSet
    End Function

    ''' <summary>
    ''' returns scalar test data of the selected test type within the given dates
    ''' </summary>
    ''' <param name="asset_org_site">ORGSITE of asset</param>
    ''' <param name="asset_UUID">the uuid of the machine.</param>
    ''' <param name="belmemex_mloc_type_id">points to BELMEMEX_MLOC_TYPE_ID of Q_BELMEMEX_MLOC table and is required.  Contains the location of the test</param>
    ''' <param name="belmemex_as_sect_id">points to BELMEMEX_AS_SECT_ID of Q_BELMEMEX_AS_SECT and contains the sub location of the test</param>
    ''' <param name="test_type_id">the belmemex test type (Q_BELMEMEX_TEST_TYPE). Ex. BELMEMEX_TTP_ID = 200, or BELMEMEX_TTP_ID = 300</param>
    ''' <param name="min_gmt_event">in string format="M/d/yyyy hh:mm:ss tt" in GMT time specifying the minimum data date . Data is Ordered desending by Gmt_event</param>
    ''' <param name="max_gmt_event">in string format="M/d/yyyy hh:mm:ss tt" in GMT time specifying the maximum data date. </param>
    ''' <returns> single test data as Dataset</returns>
    Public Function getBelmeMexTestScalarData(ByVal asset_org_site As String, ByVal asset_UUID As String, ByVal belmemex_mloc_type_id As String,
                                          ByVal belmemex_as_sect_id As String, ByVal test_type_id As String, ByVal min_gmt_event As String,
                                          Optional max_gmt_event As String = "") As DataSet
        Dim objDataSet As New DataSet
        Dim s_params As String() = {"sConnectToken", "asset_org_site", "asset_UUID", "belmemex_mloc_type_id", "belmemex_as_sect_id", "test_type_id", "min_gmt_event", "max_gmt_event", "show_all"}
        ' As in getBelmeMexTestNumData, asset_org_site is sent empty and show_all is "1". When
        ' max_gmt_event is omitted it goes out as "".
        Dim s_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(),
                                    "", asset_UUID, belmemex_mloc_type_id, belmemex_as_sect_id, test_type_id, min_gmt_event,
                                    max_gmt_event, "1"}
        Try
            objDataSet = getList("getBelmeMexTestScalarData", s_params, s_values, "", Nothing, "")
        Catch ex As Exception
            ' The exception is dropped, and the caller only sees Nothing.
            objDataSet = Nothing
        End Try

        Return objDataSet
    End Function

    ''' <summary>
    ''' returns scalar test data as Dataset of the selected test type, from tst (single), tst1 (single), tst2 (bi-phase) data tables. 
    ''' </summary>
    ''' <param name="asset_org_site">ORGSITE of machine.</param>
    ''' <param name="asset_UUID">the uuid of the machine.</param>
    ''' <param name="belmemex_mloc_type_id">points to BELMEMEX_MLOC_TYPE_ID of Q_BELMEMEX_MLOC table and is required.  Contains the location of the test</param>
    ''' <param name="belmemex_as_sect_id"> points to BELMEMEX_AS_SECT_ID of Q_BELMEMEX_AS_SECT and contains the sub location of the test</param>
    ''' <param name="test_type_id">the belmemex test type (Q_BELMEMEX_TEST_TYPE). Ex. BELMEMEX_TTP_ID = 200, or BELMEMEX_TTP_ID = 300</param>
    ''' <param name="gmt_event_list">List of gmt dates of alarms, or a single gmt date.</param>
    ''' <returns>scalar test data as Dataset</returns>
    Public Function getBelmeMexTestScalarData(ByVal asset_org_site As String, ByVal asset_UUID As String, ByVal belmemex_mloc_type_id As String,
                                     ByVal belmemex_as_sect_id As String, ByVal test_type_id As String, ByVal gmt_event_list As List(Of String)) As DataSet
        Dim objDataSet As New DataSet
        Dim xtra_string As String = ""
        ' Joins the dates with ';' and no trailing separator. Entries A, B and C give "A;B;C", one
        ' entry gives just that entry, and an empty list gives "". Entries must not contain ';'
        ' themselves. This runs before the Try, so a Nothing list throws to the caller.
        For i As Integer = 0 To gmt_event_list.Count - 1
            xtra_string &= gmt_event_list.Item(i)
            If i < gmt_event_list.Count - 1 Then
                xtra_string &= ";"
            End If
        Next
        Dim s_params As String() = {"sConnectToken", "asset_org_site", "asset_UUID", "belmemex_mloc_type_id", "belmemex_as_sect_id", "test_type_id", "gmt_event_list", "show_all"}
        Dim s_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(),
                                    "", asset_UUID, belmemex_mloc_type_id, belmemex_as_sect_id, test_type_id, xtra_string,
                                     "1"}
        Try
            objDataSet = getList("getBelmeMexTestScalarData", s_params, s_values, "", Nothing, "")

        Catch ex As Exception
            objDataSet = Nothing
        End Try

        Return objDataSet

    End Function

	''' <summary>
	''' Builds a WHERE-style fragment from the first table of criteria_dataset. Each row becomes a
	''' bracketed group of column tests joined by "and", and the groups are joined by "or". Column
	''' names go into the text unquoted, so every one must pass isCriteriaColumnName. Values are put
	''' in single quotes with any single quotes inside them doubled.
	''' </summary>
	Public Function getBelmeMexTestScalarData(ByVal asset_org_site As String, ByVal asset_UUID As String, ByVal criteria_dataset As DataSet) As DataSet
		Dim objDataSet As New DataSet
		' Worked example: columns A and B with rows (1, DBNull) and (2, 3) give, apart from extra
		' spaces, " ((A ='1' and B IS NULL) or (A ='2' and B ='3')) ". With no rows the text is
		' just " () ". This loop runs outside the Try, so a bad column name or a missing table
		' reaches the caller as an exception, not as a Nothing result.
		Dim sTempString As String = " ("
		For i As Integer = 0 To criteria_dataset.Tables(0).Rows.Count - 1
			sTempString &= "("
			For j As Integer = 0 To criteria_dataset.Tables(0).Columns.Count - 1
				Dim sColumnName As String = criteria_dataset.Tables(0).Columns(j).ColumnName
				' The names are checked while the first row is built, so one bad name throws
				' before anything is sent to the service.
				If Not isCriteriaColumnName(sColumnName) Then
					Throw New ArgumentException("Invalid criteria column name: " & sColumnName, "criteria_dataset")
				End If
				sTempString &= sColumnName
                ' A NULL cell becomes IS NULL because a comparison with = NULL never matches in
                ' SQL.
                If criteria_dataset.Tables(0).Rows(i)(j) Is DBNull.Value Then
                    sTempString &= " IS NULL "
                Else
                    ' Every value is compared as a quoted string from ToString, whatever the
                    ' column type. Doubling ' keeps a value such as it's inside its quotes.
                    sTempString &= " ='" & criteria_dataset.Tables(0).Rows(i)(j).ToString.Replace("'", "''") & "' "
                End If

				If j < criteria_dataset.Tables(0).Columns.Count - 1 Then
					sTempString &= " and "
				End If
			Next
			sTempString &= ") "
			If i < criteria_dataset.Tables(0).Rows.Count - 1 Then
				sTempString &= " or "
			End If
		Next
		sTempString &= ") "

		' Only the composed criteria are sent. The mloc, section, test type and date filters of
		' the other overloads are not part of this call.
		Dim s_params As String() = {"sConnectToken", "asset_org_site", "asset_UUID", "multiple_criteria_values", "show_all"}
		Dim s_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(),
									"", asset_UUID, sTempString, "1"}

		Try
			objDataSet = getList("getBelmeMexTestScalarData", s_params, s_values, "", Nothing, "")

		Catch ex As Exception
			objDataSet = Nothing
		End Try

		Return objDataSet

	End Function

	''' <summary>
	''' True only for a non-empty name made of letters, digits, '_' and '.'. "t.test_type_id"
	''' passes, and "test_type_id desc" fails on the space. Char.IsLetterOrDigit also accepts
	''' non-ASCII letters.
	''' </summary>
	Private Shared Function isCriteriaColumnName(ByVal column_name As String) As Boolean
		If String.IsNullOrEmpty(column_name) Then Return False
		For Each c As Char In column_name
			If Not (Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "."c) Then Return False
		Next
		Return True
	End Function
	''' <summary>
	''' Returns DBVERSION with its data_value column decrypted
	''' </summary>
	''' <returns> DBVERSION in Dataset</returns>
	Public Function getdbVersion(Optional count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet

        Dim s_params As String() = {"sConnectToken", "count_only"}
        Dim s_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(), convertCountOnly(count_only)}
        Try
            Dim objDataSet As New DataSet
            objDataSet = getList("getdbVersion", s_params, s_values, row_count, Nothing, "")
            ' Only row 0 is inspected. If its data_value is non-empty, the whole column is
            ' decrypted; otherwise createNewStringColumn is applied to the column. Unlike the test
            ' searches, errors here reach the caller.
            If General.isValidDataset(objDataSet) Then
                If objDataSet.Tables(0).Columns.Contains("data_value") Then
                    If objDataSet.Tables(0).Rows(0)("data_value").ToString <> "" Then
                        decryptDataColumn(objDataSet, "data_value", "")
                    Else
                        createNewStringColumn(objDataSet, "data_value", True)
                    End If
                End If
            End If
            Return objDataSet
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' encrypts the dbversion value and updates the database.
    ''' </summary>
    ''' <param name="db_version_dataset">the new dbversion value as a dataset</param>
    ''' <param name="selected_site">the site passed on to the update.</param>
    ''' <returns>true if update of DBVERSION was success, false otherwise.</returns>
    Public Function editdbVersion(ByRef db_version_dataset As DataSet, Optional ByVal selected_site As String = "") As Boolean
        editdbVersion = False
        ' GetChanges returns a copy that holds only Modified rows, so added or deleted rows are
        ' never sent. With no modified rows it returns Nothing, and the function returns False.
        ' This line is outside the Try, so a Nothing db_version_dataset throws to the caller.
        Dim objChangedDataSet As DataSet = db_version_dataset.GetChanges(DataRowState.Modified)
        Try
            If General.isValidDataset(objChangedDataSet) Then
                ' Encryption is applied to the copy, so the caller's dataset keeps its plain
                ' values.
                encryptDataColumn(objChangedDataSet, "data_value", "")
                objChangedDataSet.DataSetName = "update_db_version"
                updateDB("editdbVersion", objChangedDataSet, True, True, selected_site, True)
                ' Reached only if updateDB did not throw. Any exception ends in False.
                editdbVersion = True
            End If
        Catch ex As Exception
            editdbVersion = False
        End Try
    End Function

    ''' <summary>
    ''' Changes the MAIN_TEMP value in TST (SINGLE TEST), TST1 (SINGLE TEST), and TST2 2 (BI-PHASE TEST) data tables.
    ''' </summary>
    ''' <param name="new_value">NEW_VALUE required. the value of the question  response in the Q_BELMEMEX_TST_TYPE_QUES table.</param>
    ''' <param name="asset_org_site">ORGSITE of asset.</param>
    ''' <param name="asset_UUID">uuid of the machine.</param>
    ''' <param name="test_type_id">TEST_TYPE_ID required. Identifies the test (PDMATTP_ID) in Q_BELMEMEX_TEST_TYPE such as OIW (PDMATTP_ID = 101) or Combined OIW and Winding Resistance (PDMATTP_ID = 102)</param>
    ''' <param name="belmemex_mloc_id">BELMEMEX_MLOC_ID point to the BELMEMEX_MLOC_ID of BELMEMEX_ML table. The unique id of the BELMEMEX_MLOC data.  Identifies the specific location on the test.</param>
    ''' <param name="min_gmt_event">in string format="M/d/yyyy hh:mm:ss tt" in GMT time specifying the minimum data date. </param>
    ''' <param name="max_gmt_event">in string format="M/d/yyyy hh:mm:ss tt" in GMT time specifying the maximum data date. </param>
    ''' <returns>true if MAIN_TEMP was upadated successfully, false otherwise.</returns>
    Public Function setSTDTestTemperature(ByVal new_value As String, ByVal asset_org_site As String, ByVal asset_UUID As String,
                                          ByVal test_type_id As String, ByVal belmemex_mloc_id As String, ByVal min_gmt_event As String,
                                          Optional ByVal max_gmt_event As String = "") As Boolean
        Dim s_params As String() = {"sConnectToken", "new_value", "asset_org_site", "asset_UUID", "test_type_id", "belmemex_mloc_id", "min_gmt_event", "max_gmt_event"}
        ' The values must stay in the same order as s_params. The asset_org_site slot is sent as
        ' an empty string, not the argument.
        Dim s_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(),
                                     new_value, "", asset_UUID, test_type_id, belmemex_mloc_id, min_gmt_event, max_gmt_event}

        Dim objXMLDoc As XmlDocument
        Dim sResult As String = ""

        Dim sMethodName As String = "setSTDTestTemperature"
        Dim bReturnValue As Boolean = False

        Try
            objXMLDoc = buildInterfaceReqXML("belmemex_interface", sMethodName, s_params, s_values)

            ' isWebServices chooses the route: the SOAP interface or the direct data service.
            If _connectToken.isWebServices = True Then
                sResult = _ISOAP.runSoapInterface("setSTDTestTemperature", objXMLDoc, "", _connectToken.GetSqlAuthenticationConnectionString()).InnerXml
            Else
                sResult = _PDS.setSTDTestTemperature(objXMLDoc).InnerXml
            End If

            ' Both checks run on the returned XML text. Reaching the next line means neither
            ' threw, and that alone is taken as success.
            checkForWebServicesReturnValues(sResult)
            checkReturnStatus(sResult)

            'if we get no error then return true
            bReturnValue = True
        Catch ex As Exception
            bReturnValue = False
        End Try
        Return bReturnValue

    End Function

    ''' <summary>
    ''' creates a record (belmemex odalevel template info) in the Q_BELMEMEX_MS_TMP (Level, EC Level, PD Level) table 
    ''' </summary>
    ''' <param name="report_template_dataset">a Dataset which contains information related to the machine on which belmemex odalevels are sampled. </param>
    ''' <param name="return_dataset">returns the record created in the database as a dataset</param>
    ''' <returns>true if record is created, false otherwise.</returns>
    ''' <remarks></remarks>
    Public Function createMSRptTemplate(ByRef report_template_dataset As DataSet, Optional ByRef return_dataset As DataSet = Nothing) As Boolean
        Dim bReturnValue As Boolean = False
        Dim objDataSet As DataSet
        ' objDataSet refers to the caller's own dataset, not a copy.
        objDataSet = report_template_dataset

        Try
            ' Nothing is written unless the dataset holds a q_belmemex_ms_tmp table. Otherwise the
            ' function returns False without calling insertIntoDB. Exceptions are swallowed and
            ' also give False.
            If General.isValidDatatable(objDataSet, "q_belmemex_ms_tmp") Then
                bReturnValue = insertIntoDB("createMSRptTemplate", objDataSet, return_dataset, "", "", True, 1, "")
            End If
        Catch ex As Exception
        End Try

        Return bReturnValue

    End Function

    ''' <summary>
    ''' removes the belmemex od template info from the database.
    ''' </summary>
    ''' <param name="ms_template_id">the ms_template_id of the extended data in Q_BELMEMEX_MS_TMP (Extended EC Level, Level data)</param>
    ''' <returns>true if the record was removed, false otherwise.</returns>
    ''' <remarks></remarks>
    Public Function removeMSRptTemplate(ms_template_id As String) As Boolean
        Dim bReturnValue As Boolean
        Dim s_params As String() = {"sConnectToken", "ms_template_id"}
        Dim s_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(), ms_template_id}
        Try
            Dim odsData As DataSet
            ' The record is fetched first, and the fetched dataset is what removeFromDB is given.
            ' ms_template_id acts only through this lookup.
            odsData = getList("getMSRptTemplate", s_params, s_values, "", Nothing, "")
            bReturnValue = removeFromDB("removeMSRptTemplate", odsData)
        Catch ex As Exception
            bReturnValue = False
        End Try
        Return bReturnValue
    End Function

    ''' <summary>
    ''' returns extended template data for given ms_template_id
    ''' </summary>
    ''' <param name="ms_template_id">the ms_template_id of the extended data in Q_BELMEMEX_MS_TMP (Extended EC Level, Level data)</param>
    ''' <returns>a Dataset with the belmemex template info.</returns>
    Public Function getMSRptTemplate(ms_template_id As String) As DataSet
        Dim s_params As String() = {"sConnectToken", "ms_template_id"}
        Dim s_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(), ms_template_id}
        Dim odsData As New DataSet
        Try
            ' Unlike the list methods below, failures here reach the caller.
            odsData = getList("getMSRptTemplate", s_params, s_values, "", Nothing, "")
        Catch ex As Exception
            Throw ex
        End Try

        Return odsData
    End Function

    ''' <summary>
    ''' returns the list of extended template data
    ''' </summary>
    ''' <param name="count_only">optional, returns count only if true.</param>
    ''' <param name="row_count">the returned count</param>
    ''' <returns>a Dataset includes belmemex template info.</returns>
    Public Function getMSRptTemplateList(Optional count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Dim s_params As String() = {"sConnectToken", "count_only"}
        Dim s_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(), convertCountOnly(count_only)}
        Dim odsData As New DataSet
        Try
            ' Failures reach the caller, as in getMSRptTemplate.
            odsData = getList("getMSRptTemplateList", s_params, s_values, row_count, Nothing, "")
        Catch ex As Exception
            Throw
        End Try
        Return odsData
    End Function

    Public Function getMSRptTemplateListByAsType(belmemex_as_type_id As String, Optional count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Dim s_params As String() = {"sConnectToken", "belmemex_as_type_id", "count_only"}
        Dim s_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(), belmemex_as_type_id, convertCountOnly(count_only)}
        Dim odsData As New DataSet
        Try
            ' As in getMSRptTemplateList, failures reach the caller.
            odsData = getList("getMSRptTemplateListByAsType", s_params, s_values, row_count, Nothing, "")
        Catch ex As Exception
            Throw
        End Try

        Return odsData
    End Function

    ''' <summary>
    ''' returns extended template data for given belmemex_agent_uuid
    ''' </summary>
    ''' <param name="belmemex_agent_uuid">the belmemex_agent_uuid pointing to BELMEMEX_AGENT_UUID in Q_BELMEMEX_AGENT table.</param>
    ''' <param name="belmemex_as_type_id">optional, points to BELMEMEX_AS_TYPE_ID in Q_BELMEMEX_AS_TYPE table.Filters belmemex template list by asset type.</param>
    ''' <param name="count_only">optional, returns count only if true.</param>
    ''' <param name="row_count">the returned count</param>
    ''' <returns>a Dataset includes belmemex template info of the machine.</returns>
    Public Function getMSRptTemplateListByBelmeMexAgent(belmemex_agent_uuid As String, _
                                            Optional belmemex_as_type_id As String = "", Optional count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Dim s_params As String() = {"sConnectToken", "belmemex_agent_uuid", "belmemex_as_type_id", "count_only"}
        Dim s_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(), belmemex_agent_uuid, belmemex_as_type_id, convertCountOnly(count_only)}
        Dim odsData As New DataSet
        Try
            ' As in getMSRptTemplateList, failures reach the caller.
            odsData = getList("getMSRptTemplateListByBelmeMexAgent", s_params, s_values, row_count, Nothing, "")
        Catch ex As Exception
            Throw
        End Try

        Return odsData
    End Function

    Public Function getMSRptTemplateTemp() As DataSet
        ' structure_only is always "1", and no filter values are sent.
        Dim s_params As String() = {"sConnectToken","structure_only"}
        Dim s_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(),"1"}
        Dim odsData As New DataSet
        Try
            ' Failures reach the caller.
            odsData = getList("getMSRptTemplateTemp", s_params, s_values, "", Nothing, "")
        Catch ex As Exception
            Throw
        End Try

        Return odsData
    End Function

    ''' <summary>
    ''' returns the sites and groups assigned to given agent. 
    ''' </summary>
    ''' <param name="agent_uuid">belmemex agent uuid</param>
    ''' <param name="rstat_type_code">optional, the rstatus of the site.</param>
    ''' <param name="count_only">optional, returns count only if true.</param>
    ''' <param name="row_count">optional, the returned count.</param>
    ''' <returns>a dataset with the site and group data</returns>
    Public Function getAgentAssignedSitesAndGroups(ByVal agent_uuid As String, Optional ByVal rstat_type_code As String = "1", Optional count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        ' Errors reach the caller here, unlike the test searches that return Nothing.
        Try
            Dim s_params As String() = {"sConnectToken", "agent_uuid", "rstat_type_code", "count_only"}
            Dim s_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(), agent_uuid, rstat_type_code, convertCountOnly(count_only)}
            Return processGetObjectRequest("getAgentAssignedSitesAndGroups", s_params, s_values, row_count, Nothing, "")
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Returns the list of agents and groups count on Site, Site data needs to be set by using parent (DbObject)'s setParentDBServer function.
    ''' </summary>
    ''' <param name="include_testers">true if testers will be included, false otherwise.</param>
    ''' <param name="rstat_type_code">optional, the rstatus of the site.</param>
    ''' <param name="row_count">optional, the returned count.</param>
    ''' <param name="count_only">optional, returns count only if true.</param>
    ''' <returns>the list of agents and groups count on Site as a dataset, Site data needs to be set by using parent (DbObject)'s setParentDBServer function.</returns>
    Public Function getAgentsAndGroupsCountOnSite(Optional ByVal rstat_type_code As String = "1", Optional include_testers As Boolean = False, Optional count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Try
            Dim s_params As String() = {"sConnectToken", "rstat_type_code", "include_testers", "count_only"}
            ' include_testers is converted with the same Boolean-to-string helper as count_only.
            Dim s_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(), rstat_type_code, convertCountOnly(include_testers), convertCountOnly(count_only)}
            Return getList("getAgentsAndGroupsCountOnSite", s_params, s_values, row_count, Nothing, "")
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Returns belmemex and power us supported values for HEALTH_LEVEL data on a site, which points to a table containing values of green, yellow, red , white, gray, black (refer Q_HEALTH_LEVEL table)
    ''' </summary>
    ''' <param name="belmemex_only">true if belmemex_only query is necessary, otherwise returns powerus data.</param>
    ''' <returns>belmemex or power us HEALTH_LEVEL data as Dataset</returns>
    Public Function getHealthLevel(Optional belmemex_only As Boolean = True) As DataSet
        Dim s_params As String() = {"sConnectToken", "belmemex_only"}
		' belmemex_only defaults to True, so the power us data is returned only when False is
		' passed.
		Dim s_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(), convertCountOnly(belmemex_only)}
        Try
            Return getList("getHealthLevel", s_params, s_values, "", Nothing, "")
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' We are copying the drive info from segments into the machine it connects to since segment/machine are matched one to one.
    ''' The difference is that machine/drive info collects a timestamp when a new record is entered for a machine. 
    ''' For segments there is a single record for the segment set by the user (no time stamps).
    ''' Use of this to query for drive information in the IMS is done as a way to encapsulate if we later decide to change the logic
    ''' to collect time stamped drive info for segments.
    ''' </summary>
    ''' <param name="segment_uuid">UUID of the segment</param>
    ''' <param name="asset_uuid">UUID of its machine</param>
    Public Sub copySegmentDriveToAssetDrive(ByVal segment_uuid As String, ByVal asset_uuid As String)
        Dim objSegmentDriveDataset As New DataSet
        Dim objAssetDriveDataset As New DataSet
        ' Any failure, including one from getDriveOnSegment or getDriveOnAsset, reaches the
        ' caller, so a copy or removal that did not happen is not reported as done.
        Try
            'Get the segment record
            objSegmentDriveDataset = getDriveOnSegment(segment_uuid)
            'Get the latest asset record.
            objAssetDriveDataset = getDriveOnAsset(asset_uuid)
            ' If the segment has a drive row, its fields overwrite the asset's first drive row.
            ' When the asset has no drive row, a new row keyed by asset_uuid receives them.
            ' Without a segment row, every asset drive row returned is removed. Only row 0 of
            ' either dataset is used.
            If objSegmentDriveDataset.Tables(0).Rows.Count > 0 Then
                'It is possible that the segment has not been assigned a Drive.
                'In this case this will leave the asset drive empty if there is one
                'that was just created on the asset and then the user has picked the company one (and there is no drive on the segment).
                'FOR ALL OTHER CASES We are making a copy of the segment record to the machine record to keep things consistent.
                If objAssetDriveDataset.Tables(0).Rows.Count = 0 Then
                    ' The new row is added before its fields are set, and only asset_uuid is
                    ' filled here. The copy below fills the rest.
                    Dim objDR As DataRow = objAssetDriveDataset.Tables(0).NewRow
                    objAssetDriveDataset.Tables(0).Rows.Add(objDR)
                    objDR("asset_uuid") = asset_uuid
                End If
                ' Columns not copied below keep the values already on the asset row. Each named
                ' column must exist in both tables. A missing one throws to the caller, and
                ' editDriveOnAsset is not reached.
                Dim objDataRow As DataRow = objAssetDriveDataset.Tables(0).Rows(0)
                objDataRow("manufacturer") = objSegmentDriveDataset.Tables(0).Rows(0)("manufacturer")
                objDataRow("model") = objSegmentDriveDataset.Tables(0).Rows(0)("model")
                objDataRow("serial") = objSegmentDriveDataset.Tables(0).Rows(0)("serial")
                objDataRow("asset_identification") = objSegmentDriveDataset.Tables(0).Rows(0)("asset_identification")
                objDataRow("vf_mode") = objSegmentDriveDataset.Tables(0).Rows(0)("vf_mode")
                objDataRow("stator_voltage") = objSegmentDriveDataset.Tables(0).Rows(0)("stator_voltage")
                objDataRow("stator_current") = objSegmentDriveDataset.Tables(0).Rows(0)("stator_current")
                objDataRow("stator_horse_power") = objSegmentDriveDataset.Tables(0).Rows(0)("stator_horse_power")
                objDataRow("stator_min_frequency") = objSegmentDriveDataset.Tables(0).Rows(0)("stator_min_frequency")
                objDataRow("stator_max_frequency") = objSegmentDriveDataset.Tables(0).Rows(0)("stator_max_frequency")
                objDataRow("armature_kilowatts") = objSegmentDriveDataset.Tables(0).Rows(0)("armature_kilowatts")
                objDataRow("armature_voltage") = objSegmentDriveDataset.Tables(0).Rows(0)("armature_voltage")
                objDataRow("armature_current") = objSegmentDriveDataset.Tables(0).Rows(0)("armature_current")
                objDataRow("armature_horse_power") = objSegmentDriveDataset.Tables(0).Rows(0)("armature_horse_power")
                objDataRow("field_voltage") = objSegmentDriveDataset.Tables(0).Rows(0)("field_voltage")
                objDataRow("field_current") = objSegmentDriveDataset.Tables(0).Rows(0)("field_current")
                objDataRow("field_reg_voltage") = objSegmentDriveDataset.Tables(0).Rows(0)("field_reg_voltage")
                objDataRow("field_reg_current") = objSegmentDriveDataset.Tables(0).Rows(0)("field_reg_current")
                objDataRow("field_reg_type") = objSegmentDriveDataset.Tables(0).Rows(0)("field_reg_type")

                editDriveOnAsset(asset_uuid, objAssetDriveDataset)
            Else
                If objAssetDriveDataset.Tables(0).Rows.Count > 0 Then
                    ' removeFromDB is given every row that getDriveOnAsset returned for this
                    ' asset.
                    removeFromDB("removeDriveOnAsset", objAssetDriveDataset)
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' gets drive data on an asset
    ''' </summary>
    ''' <param name="asset_UUID">the UUID of the asset on whihch drive is found</param>
    Public Function getDriveOnAsset(Optional asset_UUID As String = "") As DataSet
        ' With the default asset_UUID, the request carries an empty string for it.
        Dim s_params As String() = {"sConnectToken", "asset_UUID"}
        Dim s_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(), asset_UUID}
        Try
            Return getList("getDriveOnAsset", s_params, s_values, "", Nothing, "")
        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
End Namespace
