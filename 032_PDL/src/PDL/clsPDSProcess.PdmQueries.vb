Imports System.Xml
Imports System.Data.SqlClient
Imports System.Math
Imports belmemex.util
Imports System.IO
Imports Utility

Namespace PDL
Partial Public Class clsPDSProcess

	''' <summary>
	''' Returns the result of InsertAssetByModel, or Nothing when any step throws; the exception is
	''' not passed on. The asset table needs at least one row, because its first row supplies the
	''' asset_model audit fields.
	''' </summary>
	Friend Function createAssetByModel(ByVal connection_string As String, ByRef insert_dataset As DataSet, ByVal meas_loc_site As String, ByVal model_db_site As String, ByVal model_db_id As String, ByVal model_id As String)
		Dim cnDB As SqlConnection = Nothing
		Dim insert_result As Object

		Dim xml_def_doc As New Xml.XmlDocument
		Dim ds_def As New DataSet
		Dim xml_def_doc_string As String
		Dim xml_def_reader As Xml.XmlTextReader
		Dim remove_keys As String(,) = Nothing
		Dim remove_cols As String(,) = Nothing

		Dim lu_setup_qry As String
		Dim da_lu_setup As SqlDataAdapter
		Dim ds_lu_setup As New DataSet 'setup dataset to check for lookuptables
		Dim new_rw As DataRow
		Try
			cnDB = Global.belmemex.util.General.initializeConnection(connection_string)

			'before the query load the model stuff to start the transaction
			lu_setup_qry = "SELECT * FROM asset_model where 1=2"
			' The 1=2 filter returns no rows, only the asset_model columns, so NewRow gets that
			' table's schema.
			da_lu_setup = New SqlDataAdapter(lu_setup_qry, cnDB)
			da_lu_setup.Fill(ds_lu_setup, "asset_model")
			new_rw = ds_lu_setup.Tables("asset_model").NewRow
			new_rw("asset_org_site") = insert_dataset.Tables("asset").Rows(0)("asset_org_site")
			new_rw("model_db_site") = model_db_site
			new_rw("model_db_id") = model_db_id
			new_rw("model_id") = model_id
			new_rw("gmt_last_updated") = insert_dataset.Tables("asset").Rows(0)("gmt_last_updated")
			new_rw("last_upd_db_site") = insert_dataset.Tables("asset").Rows(0)("last_upd_db_site")
			new_rw("last_upd_db_id") = insert_dataset.Tables("asset").Rows(0)("last_upd_db_id")
			new_rw("lc_IsPending") = insert_dataset.Tables("asset").Rows(0)("lc_IsPending")
			ds_lu_setup.Tables("asset_model").Rows.Add(new_rw)
			' The caller's dataset keeps this asset_model table even if a later step fails.
			insert_dataset.Merge(ds_lu_setup)

			'now load the asset insert if it exists
			insert_dataset.DataSetName = "insert_asset_by_model"

			xml_def_doc.Load(InsertDefLocation)
			' DataSetName must be set first, because it is the element looked up in the definition
			' file. If that element is missing, Item(0) is Nothing, the call throws and the method
			' returns Nothing.
			xml_def_doc_string = xml_def_doc.GetElementsByTagName(insert_dataset.DataSetName).Item(0).OuterXml  'this returns just the requested part of the definition file 
			xml_def_reader = New XmlTextReader(xml_def_doc_string, XmlNodeType.Document, Nothing)
			ds_def.ReadXml(xml_def_reader)

			'create arrays given the XML structure of the incoming dataset
			filterColumns(insert_dataset, ds_def, remove_keys, remove_cols)

			insert_result = _clsDBGlobals.InsertAssetByModel(cnDB, insert_dataset, ds_def, remove_keys, remove_cols, meas_loc_site, True)
		Catch ex As Exception
			insert_result = Nothing
		Finally
			If cnDB IsNot Nothing Then cnDB.Close()
		End Try
		Return insert_result
	End Function

#Region "PdM Queries"
	Private Function getBelmeMexBaselineTestDataDataSet(ByVal connection_string As String, _
									  ByVal incoming_params As String(,), _
									  ByVal level_2_qry_xml As Xml.XmlDocument,
									  ByRef row_count As String) As DataSet
		Dim ds_results As New DataSet
		Dim baseline_params As String(,)
		Dim incoming_params_no_test As String(,)

		Dim params_to_get_a_baseline_name As String()
		Dim relation_params_to_add_test_event As String(,)
		Dim params_to_get_recent_baseline_gmt_event As String()
		Dim baseline_ds As DataSet


		'within the events locate the baseline events if they exist and then load that data when not excluded
		Try 'thjis begins the whole process
			' Slot 6 is read by position. The exact text "False" returns a DataSet with no tables.
			If incoming_params(6, 1) <> "False" Then

				'get most recent gmt_event for specified baseline name for assets
				params_to_get_a_baseline_name = New String() {"asset_org_site", "asset_UUID", "belmemex_as_sect_id", "test_type_id", "baseline"}
				relation_params_to_add_test_event = New String(0, 2) {}
				relation_params_to_add_test_event(0, 0) = "baseline"
				relation_params_to_add_test_event(0, 1) = 1 'join type (0=cross, 1 = inner, 2=left, 3=right)
				relation_params_to_add_test_event(0, 2) = 3 'join_on (0 = no join, 1 = left, 2 = right, 3 = left and right)


				baseline_params = changeParams(incoming_params, params_to_get_a_baseline_name, relation_params_to_add_test_event)
				params_to_get_recent_baseline_gmt_event = New String() {"asset_org_site", "asset_UUID", "belmemex_as_sect_id", "test_type_id", "min_gmt_event", "max_gmt_event", "count_only"}
				incoming_params_no_test = changeParams(incoming_params, params_to_get_recent_baseline_gmt_event)


				baseline_ds = New DataSet

				baseline_ds = getListFromDBUsingLookupXML("getBelmeMexTestEventByAsset", connection_string, baseline_params, level_2_qry_xml, row_count)
				'condition if there is no data of the specified maximum gmt_event
				If baseline_ds.Tables("q_belmemex_test_event_by_asset").Rows.Count > 0 Then
					' When the latest baseline event equals slot 4 of the request, nothing is
					' loaded here. ds_results keeps no tables, so the fallback below fetches the
					' test once instead of twice.
					If Not baseline_ds.Tables("q_belmemex_test_event_by_asset").Rows(0)("gmt_event") = incoming_params(4, 1) Then

						'get the whole baseline thing
						ds_results = getListFromDBUsingLookupXML("getBelmeMexTestEventByAsset", connection_string, incoming_params_no_test, level_2_qry_xml, row_count)
						ds_results.Merge(getListFromDBUsingLookupXML("getBelmeMexTestEventNumData", connection_string, incoming_params_no_test, level_2_qry_xml, row_count))
						ds_results.Merge(getListFromDBUsingLookupXML("getBelmeMexTestScalarData", connection_string, incoming_params_no_test, level_2_qry_xml, row_count))
						ds_results.Merge(getListFromDBUsingLookupXML("getBelmeMexTestRawData", connection_string, incoming_params_no_test, level_2_qry_xml, row_count))

						'change all of the parameters that are non-test specific with the test specific ones you just setup (orig test and baseline tests)
						incoming_params_no_test(4, 1) = baseline_ds.Tables("q_belmemex_test_event_by_asset").Rows(0)("gmt_event")
						' Slots 4 and 5 get the same baseline gmt_event value, and the next four
						' lookups run with it and merge next to the requested test.
						incoming_params_no_test(5, 1) = baseline_ds.Tables("q_belmemex_test_event_by_asset").Rows(0)("gmt_event") 'set valuee back to orig test gmt event

						'now load baseline
						ds_results.Merge(getListFromDBUsingLookupXML("getBelmeMexTestEventByAsset", connection_string, incoming_params_no_test, level_2_qry_xml, row_count))
						ds_results.Merge(getListFromDBUsingLookupXML("getBelmeMexTestEventNumData", connection_string, incoming_params_no_test, level_2_qry_xml, row_count))
						ds_results.Merge(getListFromDBUsingLookupXML("getBelmeMexTestScalarData", connection_string, incoming_params_no_test, level_2_qry_xml, row_count))
						ds_results.Merge(getListFromDBUsingLookupXML("getBelmeMexTestRawData", connection_string, incoming_params_no_test, level_2_qry_xml, row_count))

						'convert raw_data to base64
						Global.belmemex.util.General.convertBinarytoBase64(ds_results, "raw_data")

					End If
				End If
				'case of a dataset that needs not gmt_event comparison (since the original test doesn't have it (dah!) )
				If ds_results.Tables.Count <= 0 Then
					'get the whole baseline thing
					ds_results = getListFromDBUsingLookupXML("getBelmeMexTestEventByAsset", connection_string, incoming_params_no_test, level_2_qry_xml, row_count)
					ds_results.Merge(getListFromDBUsingLookupXML("getBelmeMexTestEventNumData", connection_string, incoming_params_no_test, level_2_qry_xml, row_count))
					ds_results.Merge(getListFromDBUsingLookupXML("getBelmeMexTestScalarData", connection_string, incoming_params_no_test, level_2_qry_xml, row_count))
					ds_results.Merge(getListFromDBUsingLookupXML("getBelmeMexTestRawData", connection_string, incoming_params_no_test, level_2_qry_xml, row_count))
					Global.belmemex.util.General.convertBinarytoBase64(ds_results, "raw_data")
				End If
				'load raw_data if it in a file
				If ds_results.Tables("q_belmemex_test_event_by_asset").Rows.Count > 0 Then
					If ds_results.Tables("q_belmemex_test_event_by_asset").Columns.Contains("raw_data_file_location") Then
						If Not (ds_results.Tables("q_belmemex_test_event_by_asset").Rows(0).Item("raw_data_file_location") Is DBNull.Value) Then
							loadRawDataFromFile(ds_results.Tables("q_belmemex_test_event_by_asset").Rows(0).Item("raw_data_file_location").ToString, ds_results, "q_belmemex_test_raw_data", "raw_data")
						End If
					End If
				End If
			End If
			Return ds_results

		Catch ex As Exception
			ex.Source = "getBelmeMexBaselineTestDataDataSet"
			Throw ex
		End Try
	End Function


	Private Function getBelmeMexBaselineTestScalarDataDataSet(ByVal connection_string As String, _
									  ByVal incoming_params As String(,), _
									  ByVal level_2_qry_xml As Xml.XmlDocument,
									  ByRef row_count As String) As DataSet
		Dim ds_results As New DataSet
		Dim ds_template As New DataSet
		Dim baseline_params As String(,)
		Dim incoming_params_no_test As String(,)
		Dim template_params As String(,)

		Dim params_to_get_a_baseline_name As String()
		Dim relation_params_to_add_test_event As String(,)
		Dim params_to_get_recent_baseline_gmt_event As String()
		Dim baseline_ds As DataSet
		Dim param_list_only_gmt_event_changed As String()
		Try 'thjis begins the whole process
			'do the test_data portion
			params_to_get_recent_baseline_gmt_event = New String() {"asset_org_site", "asset_UUID", "belmemex_as_sect_id", "test_type_id", "min_gmt_event", "max_gmt_event"}
			incoming_params_no_test = changeParams(incoming_params, params_to_get_recent_baseline_gmt_event)

			params_to_get_a_baseline_name = New String() {"asset_org_site", "asset_UUID", "belmemex_as_sect_id", "test_type_id", "baseline"}
			relation_params_to_add_test_event = New String(0, 2) {}
			relation_params_to_add_test_event(0, 0) = "baseline"
			relation_params_to_add_test_event(0, 1) = 1 'join type (0=cross, 1 = inner, 2=left, 3=right)
			relation_params_to_add_test_event(0, 2) = 3 'join_on (0 = no join, 1 = left, 2 = right, 3 = left and right)

			baseline_params = changeParams(incoming_params, params_to_get_a_baseline_name, relation_params_to_add_test_event)
			baseline_ds = New DataSet
			' If no baseline row is found, ds_results keeps no tables and is returned empty.
			baseline_ds = getListFromDBUsingLookupXML("getBelmeMexTestEventByAsset", connection_string, baseline_params, level_2_qry_xml, row_count)
			'condition if there is no data of the specified maximum gmt_event
			If baseline_ds.Tables("q_belmemex_test_event_by_asset").Rows.Count > 0 Then
				'change all of the parameters that are non-test specific with the test specific ones you just setup (orig test and baseline tests)
				incoming_params_no_test(4, 1) = baseline_ds.Tables("q_belmemex_test_event_by_asset").Rows(0)("gmt_event")
				incoming_params_no_test(5, 1) = baseline_ds.Tables("q_belmemex_test_event_by_asset").Rows(0)("gmt_event")
				param_list_only_gmt_event_changed = New String() {"belmemex_as_sect_id", "test_type_id"}
				' The template lookups get no asset or gmt_event parameters, only
				' belmemex_as_sect_id and test_type_id.
				template_params = changeParams(incoming_params, param_list_only_gmt_event_changed)
				'get template (use parameter names that are only test break identifier parameters...
				ds_results = getListFromDBUsingLookupXML("getBelmeMexTestEventNumDataTemplate", connection_string, template_params, level_2_qry_xml, row_count)
				ds_results.Merge(getListFromDBUsingLookupXML("getBelmeMexTestScalarDataTemplate", connection_string, template_params, level_2_qry_xml, row_count))
				'get the scalar baseline thing
				ds_results.Merge(getListFromDBUsingLookupXML("getBelmeMexTestEventByAsset", connection_string, incoming_params_no_test, level_2_qry_xml, row_count))
				ds_results.Merge(getListFromDBUsingLookupXML("getBelmeMexTestEventNumData", connection_string, incoming_params_no_test, level_2_qry_xml, row_count))
				ds_results.Merge(getListFromDBUsingLookupXML("getBelmeMexTestScalarData", connection_string, incoming_params_no_test, level_2_qry_xml, row_count))

				' The indexes assume each lookup added one new table in merge order: 0 and 1 the
				' templates, 2 the events, 3 num data, 4 scalar data.
				ds_results.Tables(4).Columns.Add("severity_rank")
				ds_results.Tables(4).Columns.Add("display_color")

				'remember 0 based index....
				'add relations
				Dim check_data_table_relation As DataRelation
				' This relation adds a unique constraint on gmt_event in table 2 and a foreign key
				' on the child. Add throws if event gmt_event values repeat or a data row's
				' gmt_event is not among them.
				check_data_table_relation = New DataRelation("q_belmemex_test_event_num_data", ds_results.Tables(2).Columns("gmt_event"), ds_results.Tables(3).Columns("gmt_event"))
				ds_results.Relations.Add(check_data_table_relation)

				check_data_table_relation = New DataRelation("q_belmemex_test_scalar_data", ds_results.Tables(2).Columns("gmt_event"), ds_results.Tables(4).Columns("gmt_event"))
				ds_results.Relations.Add(check_data_table_relation)

			End If
			'load raw_data if it in a file
			If ds_results.Tables.Contains("belmemex_test_event") Then
				If ds_results.Tables("belmemex_test_event").Rows.Count > 0 Then
					If ds_results.Tables("belmemex_test_event").Columns.Contains("raw_data_file_location") Then
						If Not (ds_results.Tables("q_belmemex_test_event_by_asset").Rows(0).Item("raw_data_file_location") Is DBNull.Value) Then
							loadRawDataFromFile(ds_results.Tables("q_belmemex_test_event_by_asset").Rows(0).Item("raw_data_file_location").ToString, ds_results, "q_belmemex_test_raw_data", "raw_data")
						End If
					End If
				End If
			End If

			Return ds_results


		Catch ex As Exception
			ex.Source = "getBELMEMEXBaselineTestScalarDataDataSet"
			Throw ex
		End Try
	End Function


	Function getDBServerTime(ByVal connection_string As String) As DataSet
		Dim ds_server_time As New DataSet
		' Starting with a new connection object gives the Close in Finally an object even when
		' initializeConnection throws.
		Dim cnDB As New SqlConnection
		Try

			cnDB = Global.belmemex.util.General.initializeConnection(connection_string)
			ds_server_time = clsDBGlobals.GetServerTime(cnDB)
			ds_server_time.DataSetName = "db_server_info"


			Return ds_server_time

		Catch ex As Exception
			ex.Source = "getBelmeMexSpaPeak"
			Throw (ex)
		Finally
			cnDB.Close()
			cnDB = Nothing
			' The return value is taken before Finally runs, so clearing the local does not change
			' what the caller gets.
			ds_server_time = Nothing
		End Try
	End Function


	Private Function getBelmeMexSpaPeak(ByVal connection_string As String,
										ByVal incoming_params As String(,),
										ByVal level_2_qry_xml As Xml.XmlDocument,
										ByRef row_count As String) As DataSet
		Dim ds_results As New DataSet
		Try

			ds_results = getListFromDBUsingLookupXML("getBelmeMexSpaPeak", connection_string, incoming_params, level_2_qry_xml, row_count)

			Return ds_results

		Catch ex As Exception
			ex.Source = "getBelmeMexSpaPeak"
			Throw (ex)
		Finally
			' The return value is taken before Finally runs, so clearing the local does not change
			' what the caller gets.
			ds_results = Nothing

		End Try
	End Function


	Private Function getSpaAlarmReg(ByVal connection_string As String,
										ByVal incoming_params As String(,),
										ByVal level_2_qry_xml As Xml.XmlDocument,
										ByRef row_count As String) As DataSet
		Dim ds_results As New DataSet
		Try

			ds_results = getListFromDBUsingLookupXML("getSpaAlarmReg", connection_string, incoming_params, level_2_qry_xml, row_count)

			ds_results.DataSetName = "spa_alarm_reg"

			Return ds_results

		Catch ex As Exception
			ex.Source = "getSpaAlarmReg"
			Throw (ex)
		Finally
			ds_results = Nothing

		End Try
	End Function


	Private Function getBelmeMexTestScalarDataDataSet(ByVal connection_string As String, _
												  ByVal incoming_params As String(,), _
												  ByVal level_2_qry_xml As Xml.XmlDocument, _
												  ByRef row_count As String) As DataSet
		'Created 9/23/2011:  instead of using standard getList structure, use the direct pieces of the structure to customize
		'to use new general xml files
		'Note:  if there is a required change, then don't do get the data in the same function
		Dim ds_results As New DataSet
		Dim cnDB As New SqlConnection

		Dim event_log_params(,) As Object = Nothing
		Dim process_test_params_extened(,) As Object = Nothing
		Dim add_relations As Boolean = True
		Dim changed_gmt_event As Boolean = False

		Try
			Dim test_params_to_change As String() = {"belmemex_as_sect_id", "test_type_id", "show_all"}
			' This is built from the array before add_relations is removed below.
			Dim incoming_params_ex_test As String(,) = changeParams(incoming_params, test_params_to_change)

			cnDB = Global.belmemex.util.General.initializeConnection(connection_string)
			'check if relations must be added
			For i As Integer = 0 To (incoming_params.Length / 3) - 1
				If incoming_params(i, 0) = "add_relations" Then
					If incoming_params(i, 1) = "0" Then
						' Only "0" turns relations off; any other value keeps them.
						add_relations = False
					End If
					' incoming_params is reassigned here. Every later positional read, such as
					' incoming_params(6, 1), sees the array without the add_relations row. Exit
					' For is needed because the loop bound was worked out once from the old
					' length.
					incoming_params = removeParams(incoming_params, "add_relations")
					Exit For
				End If
			Next

			General.getQueryInfoFromXML("q_belmemex_test_event_num_data_tmp", level_2_qry_xml, event_log_params)
			_clsDBTest.q_belmemex_test_event_num_data_tmp(cnDB, incoming_params_ex_test, event_log_params, ds_results)
			ds_results.Tables("q_belmemex_test_event_num_data_tmp").TableName = "q_belmemex_test_event_num_data_tmp"

			General.getQueryInfoFromXML("q_belmemex_test_scalar_data_tmp", level_2_qry_xml, event_log_params)
			_clsDBTest.q_belmemex_test_scalar_data_tmp(cnDB, incoming_params_ex_test, event_log_params, ds_results)
			ds_results.Tables("q_belmemex_test_scalar_data_tmp").TableName = "q_belmemex_test_scalar_data_tmp"

			General.getQueryInfoFromXML("q_belmemex_test_event_by_asset", level_2_qry_xml, event_log_params)
			test_params_to_change = {"asset_org_site", "asset_uuid", "belmemex_as_sect_id", "test_type_id", _
										"min_gmt_event", "max_gmt_event", "source_filter", "lc_test_status"}
			Dim test_params_extended As String(,) = changeParams(incoming_params, test_params_to_change)
			' Any value other than "1" in slot 6 runs the baseline lookup.
			If (incoming_params(6, 1) <> "1") Then

				Dim baseline_params As String(,)
				'change parameters int a specific baseline request
				Dim params_to_get_a_baseline_name As String() = {"asset_org_site", "asset_uuid", "belmemex_as_sect_id", "test_type_id", "baseline", "source_filter", "lc_test_status"}
				Dim relation_params_to_add_test_event As String(,) = New String(0, 2) {}

				relation_params_to_add_test_event(0, 0) = "baseline"
				relation_params_to_add_test_event(0, 1) = 1 'join type (0=cross, 1 = inner, 2=left, 3=right)
				relation_params_to_add_test_event(0, 2) = 3 'join_on (0 = no join, 1 = left, 2 = right, 3 = left and right)

				baseline_params = changeParams(incoming_params, params_to_get_a_baseline_name, relation_params_to_add_test_event)

				Dim event_by_baseline_ds As New DataSet
				General.getQueryInfoFromXML("q_belmemex_test_event_by_asset", level_2_qry_xml, event_log_params)
				_clsDBTest.q_belmemex_test_event_by_asset(cnDB, baseline_params, event_log_params, BELMEMEX_DatabaseType.SQL_Server, event_by_baseline_ds)
				'condition if there is no data of the specified maximum gmt_event
				If event_by_baseline_ds.Tables("q_belmemex_test_event_by_asset").Rows.Count > 0 Then
					'add additiononal parameters if not original comparative
					Dim baseline_event_is_gmt_event_max As Boolean = False
					If Not test_params_extended(4, 1) = "" Then
						' A baseline event is only added, as additional_gmt_event_list, when it is
						' earlier than slot 4 of the extended parameters. An empty slot 4 skips
						' the comparison.
						If event_by_baseline_ds.Tables("q_belmemex_test_event_by_asset").Rows(0)("gmt_event") < test_params_extended(4, 1) Then
							baseline_event_is_gmt_event_max = True
						End If
					End If

					If baseline_event_is_gmt_event_max Then
						Dim param_to_add_gmt_event_list As String(,) = New String(0, 2) {}
						param_to_add_gmt_event_list(0, 0) = "additional_gmt_event_list"
						param_to_add_gmt_event_list(0, 1) = event_by_baseline_ds.Tables("q_belmemex_test_event_by_asset").Rows(0)("gmt_event")
						param_to_add_gmt_event_list(0, 2) = 3
						'add the parameters to get event from baseline
						test_params_extended = addParams(test_params_extended, param_to_add_gmt_event_list)
						changed_gmt_event = True
					End If
				End If
			End If

			General.getQueryInfoFromXML("q_belmemex_test_event_by_asset", level_2_qry_xml, event_log_params)
			' Num and scalar data, their extra columns and the relations are filled only when the
			' event query counts at least one row. Spectral peaks and alarm settings below are
			' queried either way.
			If _clsDBTest.q_belmemex_test_event_by_asset(cnDB, test_params_extended, event_log_params, BELMEMEX_DatabaseType.SQL_Server, ds_results) > 0 Then

				test_params_to_change = {"asset_org_site", "asset_uuid", "belmemex_as_sect_id", "test_type_id", "min_gmt_event", "max_gmt_event", "show_all", "source_filter", "lc_test_status"}
				' additional_gmt_event_list is only named when it was added above, since
				' changed_gmt_event is only set there.
				If (changed_gmt_event) Then
					test_params_to_change = {"asset_org_site", "asset_uuid", "belmemex_as_sect_id", "test_type_id", "min_gmt_event", "max_gmt_event", "additional_gmt_event_list", "show_all", "source_filter", "lc_test_status"}
				End If

				Dim event_num_and_scalar_params As String(,) = changeParams(test_params_extended, test_params_to_change, incoming_params)
				General.getQueryInfoFromXML("q_belmemex_test_event_num_data", level_2_qry_xml, event_log_params)
				_clsDBTest.q_belmemex_test_event_num_data(cnDB, event_num_and_scalar_params, event_log_params, ds_results)

				General.getQueryInfoFromXML("q_belmemex_test_scalar_data", level_2_qry_xml, process_test_params_extened)
				_clsDBTest.q_belmemex_test_scalar_data(cnDB, event_num_and_scalar_params, process_test_params_extened, ds_results)

				' Tables(4) is the scalar data only if each earlier call added exactly one table
				' in this order: 0 num tmp, 1 scalar tmp, 2 events, 3 num data, 4 scalar data. The
				' added columns are empty string columns.
				ds_results.Tables(4).Columns.Add("severity_rank") 'this is for the severity rank of the table filled in the next set of processing
				ds_results.Tables(4).Columns.Add("display_color") 'this is for the display color the severity rank filled in the next set of processing

				If add_relations Then 'inside case p_r_add_relations not turned off
					Dim check_data_table_relation As DataRelation
					' A DataRelation built this way also adds a unique constraint on gmt_event in
					' table 2 and a foreign key on the child. Relations.Add throws if a gmt_event
					' repeats among events or a data row has a gmt_event not found there.
					check_data_table_relation = New DataRelation("q_belmemex_test_event_num_data", ds_results.Tables(2).Columns("gmt_event"), ds_results.Tables(3).Columns("gmt_event"))
					ds_results.Relations.Add(check_data_table_relation)

					check_data_table_relation = New DataRelation("q_belmemex_test_scalar_data", ds_results.Tables(2).Columns("gmt_event"), ds_results.Tables(4).Columns("gmt_event"))
					ds_results.Relations.Add(check_data_table_relation)
				End If

			End If

			Dim spa_peak_params As String()
			'can be changed
			spa_peak_params = {"asset_org_site", "asset_uuid", "test_type_id", "belmemex_as_sect_id", _
										"min_gmt_event", "max_gmt_event", "source_filter", "lc_test_status"}
			If (changed_gmt_event) Then
				spa_peak_params = {"asset_org_site", "asset_uuid", "test_type_id", "belmemex_as_sect_id", _
											"min_gmt_event", "max_gmt_event", "additional_gmt_event_list", "source_filter", "lc_test_status"}
			End If


			Dim spa_peak_extended As String(,) = changeParams(test_params_extended, spa_peak_params, incoming_params)

			General.getQueryInfoFromXML("q_belmemex_spa_peak", level_2_qry_xml, event_log_params)
			_clsDBTest.q_belmemex_spa_peak(cnDB, spa_peak_extended, event_log_params, ds_results)

			Dim get_spa_alarm_reg_params As String()
			get_spa_alarm_reg_params = {"asset_org_site", "asset_uuid", "test_type_id", "belmemex_as_sect_id"}
			' This list has no gmt_event names.
			Dim spa_alarm_reg_extended As String(,) = changeParams(test_params_extended, get_spa_alarm_reg_params, incoming_params)

			General.getQueryInfoFromXML("q_belmemex_spa_alarm_reg", level_2_qry_xml, event_log_params)
			_clsDBTest.q_belmemex_spa_alarm_reg(cnDB, spa_alarm_reg_extended, event_log_params, ds_results)

			Return ds_results

		Catch ex As Exception
			ex.Source = "getBELMEMEXTestScalarDataDataSet"
			Throw ex
		Finally
			cnDB.Close()
		End Try

	End Function

	Private Function getBelmeMexTestDataDataSet(ByVal connection_string As String, _
										   ByVal incoming_params As String(,), _
									   ByVal level_2_qry_xml As Xml.XmlDocument,
									   ByRef row_count As String) As DataSet

		Dim ds_results As New DataSet
		Dim params_to_change As String(,)
		Dim baseline_params As String(,)
		Dim incoming_params_no_test As String(,)
		Dim params_to_get_a_baseline_name As String()
		Dim relation_params_to_add_test_event As String(,)
		Dim params_to_get_recent_baseline_gmt_event As String()

		Try 'this begins the whole process
			'special case of a belmemex_test_event_by_asset and belmemex_test_event_by_mload and belmemex_test_data
			'in this case the asset_org_site is the location site of the test (since we are trying to locate the test)
			params_to_change = changeParams(incoming_params, {"asset_UUID", "belmemex_as_sect_id", "test_type_id", "min_gmt_event", "max_gmt_event"})

			Dim test_params_to_change As String() = {"asset_org_site", "asset_UUID", "belmemex_as_sect_id", "test_type_id", "min_gmt_event", "max_gmt_event", "show_all"}
			Dim incoming_params_ex_test As String(,) = changeParams(incoming_params, test_params_to_change)

			'case of baseline specified and we want the baseline num and scalar data
			'get most recent gmt_event for specified baseline name for assets
			params_to_get_a_baseline_name = New String() {"asset_org_site", "asset_UUID", "belmemex_as_sect_id", "test_type_id", "baseline"}
			relation_params_to_add_test_event = New String(0, 2) {}
			relation_params_to_add_test_event(0, 0) = "baseline"
			relation_params_to_add_test_event(0, 1) = 1 'join type (0=cross, 1 = inner, 2=left, 3=right)
			relation_params_to_add_test_event(0, 2) = 3 'join_on (0 = no join, 1 = left, 2 = right, 3 = left and right)

			'get the params
			Dim i_loc As Integer
			' Each parameter row has three columns, so Length / 3 is the row count, and the
			' declared upper bound gives one slot per row. For example, 8 parameters give Length
			' 24 and ids(0 To 7).
			Dim ids(incoming_params.Length / 3 - 1) As String
			Dim omit_raw_data As Boolean

			For i_loc = 0 To ids.Length - 1
				ids(i_loc) = incoming_params(i_loc, 0)
			Next i_loc

			'only allow raw_data if calling PdM from Data Windows 
			omit_raw_data = incoming_params(Array.IndexOf(ids, "omit_raw_data"), 1)

			baseline_params = changeParams(incoming_params, params_to_get_a_baseline_name, relation_params_to_add_test_event)
			params_to_get_recent_baseline_gmt_event = New String() {"asset_org_site", "asset_UUID", "belmemex_as_sect_id", "test_type_id", "min_gmt_event", "max_gmt_event", "count_only"}
			incoming_params_no_test = changeParams(incoming_params, params_to_get_recent_baseline_gmt_event)

			'get the original test event information
			If incoming_params(6, 1) = 0 Then ' Case do not send raw data and send cut out events
			Else ' case send out all events
				'case of a dataset that needs to be inherited
				'get the most recent test (or the one specified
				Dim baseline_test_ds As New DataSet
				baseline_test_ds = getListFromDBUsingLookupXML("getBelmeMexTestEventByAsset", connection_string, baseline_params, level_2_qry_xml, row_count)
				'if a baseline_name is specified we do want a special gmt_event comparison with just baseline or the number (if specified is directly used for baseline comparison
				If baseline_test_ds.Tables("q_belmemex_test_event_by_asset").Rows.Count > 0 Then
					'condition if there is no data of the specified maximum gmt_event
					If Not baseline_test_ds.Tables("q_belmemex_test_event_by_asset").Rows(0)("gmt_event") = incoming_params(4, 1) Then

						ds_results = getListFromDBUsingLookupXML("getBelmeMexTestEventByAsset", connection_string, incoming_params_no_test, level_2_qry_xml, row_count)
						' Num and scalar data use incoming_params_ex_test (with show_all), while
						' event and raw data use incoming_params_no_test (with count_only).
						ds_results.Merge(getListFromDBUsingLookupXML("getBelmeMexTestEventNumData", connection_string, incoming_params_ex_test, level_2_qry_xml, row_count))
						ds_results.Merge(getListFromDBUsingLookupXML("getBelmeMexTestScalarData", connection_string, incoming_params_ex_test, level_2_qry_xml, row_count))
						If omit_raw_data = False Then
							ds_results.Merge(getListFromDBUsingLookupXML("getBelmeMexTestRawData", connection_string, incoming_params_no_test, level_2_qry_xml, row_count))
							If ds_results.Tables("q_belmemex_test_raw_data") IsNot Nothing Then
								If Not (ds_results.Tables("q_belmemex_test_raw_data").Rows.Count = 0 Or (ds_results.Tables("q_belmemex_test_raw_data").Columns.Count = 1)) Then
								End If
							End If
						End If
						'change all of the parameters that are non-test specific with the test specific ones you just setup (orig test and baseline tests)
						incoming_params_no_test(4, 1) = baseline_test_ds.Tables("q_belmemex_test_event_by_asset").Rows(0)("gmt_event")
						' From here both parameter sets hold the baseline gmt_event in slots 4 and
						' 5, the same value in each. The second round of lookups runs with it and
						' merges next to the first.
						incoming_params_no_test(5, 1) = baseline_test_ds.Tables("q_belmemex_test_event_by_asset").Rows(0)("gmt_event")
						'now load baseline
						incoming_params_ex_test(4, 1) = baseline_test_ds.Tables("q_belmemex_test_event_by_asset").Rows(0)("gmt_event") 'needed for the break checks that need to be at one specific place
						incoming_params_ex_test(5, 1) = baseline_test_ds.Tables("q_belmemex_test_event_by_asset").Rows(0)("gmt_event") 'needed for the break checks that need to be at one specific place

						ds_results.Merge(getListFromDBUsingLookupXML("getBelmeMexTestEventByAsset", connection_string, incoming_params_no_test, level_2_qry_xml, row_count))
						ds_results.Merge(getListFromDBUsingLookupXML("getBelmeMexTestEventNumData", connection_string, incoming_params_ex_test, level_2_qry_xml, row_count))
						ds_results.Merge(getListFromDBUsingLookupXML("getBelmeMexTestScalarData", connection_string, incoming_params_ex_test, level_2_qry_xml, row_count))

						If omit_raw_data = False Then
							ds_results.Merge(getListFromDBUsingLookupXML("getBelmeMexTestRawData", connection_string, incoming_params_no_test, level_2_qry_xml, row_count))
							If ds_results.Tables("q_belmemex_test_raw_data") IsNot Nothing Then
								If Not (ds_results.Tables("q_belmemex_test_raw_data").Rows.Count = 0 Or (ds_results.Tables("q_belmemex_test_raw_data").Columns.Count = 1)) Then
									'convert raw_data to base64
									General.convertBinarytoBase64(ds_results, "raw_data")
								End If
							End If
						End If

					End If
				End If
			End If
			'case of a dataset that needs not gmt_event comparison (since the original test doesn't have it (dah!) )

			'if no results then get data from the original test (this is in the case where the original test is a baseline)
			If ds_results.Tables.Count <= 0 Then
				' ds_results starts with no tables, so this block runs whenever the branch above
				' loaded nothing: slot 6 was 0, no baseline row was found, or the baseline is the
				' requested event.
				ds_results = getListFromDBUsingLookupXML("getBelmeMexTestEventByAsset", connection_string, incoming_params_no_test, level_2_qry_xml, row_count)
				ds_results.Merge(getListFromDBUsingLookupXML("getBelmeMexTestEventNumData", connection_string, incoming_params_ex_test, level_2_qry_xml, row_count))
				ds_results.Merge(getListFromDBUsingLookupXML("getBelmeMexTestScalarData", connection_string, incoming_params_ex_test, level_2_qry_xml, row_count))
				If omit_raw_data = False Then

					ds_results.Merge(getListFromDBUsingLookupXML("getBelmeMexTestRawData", connection_string, incoming_params_no_test, level_2_qry_xml, row_count))
					If ds_results.Tables("q_belmemex_test_raw_data") IsNot Nothing Then
						If Not (ds_results.Tables("q_belmemex_test_raw_data").Rows.Count = 0 Or (ds_results.Tables("q_belmemex_test_raw_data").Columns.Count = 1)) Then
							'convert raw_data to base64
							General.convertBinarytoBase64(ds_results, "raw_data")
						End If
					End If
				End If
			End If
			' Channel test setup is always added, using params_to_change, which leaves out
			' asset_org_site.
			ds_results.Merge(getListFromDBUsingLookupXML("getBelmeMexTestEventChannelTestSetup", connection_string, params_to_change, level_2_qry_xml, row_count))

			' Only the first event row's raw_data_file_location is read, and it is applied to
			' every row of q_belmemex_test_raw_data by meas_loc_UUID.
			If ds_results.Tables("q_belmemex_test_event_by_asset").Rows.Count > 0 Then
				If ds_results.Tables("q_belmemex_test_event_by_asset").Columns.Contains("raw_data_file_location") Then
					If Not (ds_results.Tables("q_belmemex_test_event_by_asset").Rows(0).Item("raw_data_file_location") Is DBNull.Value) Then
						loadRawDataFromFile(ds_results.Tables("q_belmemex_test_event_by_asset").Rows(0).Item("raw_data_file_location").ToString, ds_results, "q_belmemex_test_raw_data", "raw_data")
					End If
				End If
			End If

			Return ds_results
		Catch ex As Exception
			ex.Source = "getBelmeMexTestDataDataSet"
			Throw ex
		End Try
	End Function

	''' <summary>
	''' Replaces destination_column_name with the "data" text from the first table of the XML file,
	''' matched on meas_loc_UUID. That table must have meas_loc_UUID and data columns.
	''' </summary>
	Private Sub loadRawDataFromFile(ByVal file_location As String, ByRef incoming_dataset As DataSet, ByVal destination_table_name As String, ByVal destination_column_name As String)
		Dim ds_raw_data As New DataSet
		Try
			' A missing file is not an error; the table keeps the raw_data read from the database.
			If File.Exists(file_location) Then
				ds_raw_data.ReadXml(file_location)

				Dim selected_rows() As DataRow
				If Not incoming_dataset.Tables(destination_table_name).Columns.Contains(destination_column_name & "_temp") Then
					incoming_dataset.Tables(destination_table_name).Columns.Add(destination_column_name & "_temp")
				End If

				For Each pk_item As DataRow In incoming_dataset.Tables(destination_table_name).Rows
					' Single quotes are doubled so the filter stays one string literal; for
					' example, ab'c becomes 'ab''c'. Only the first matching row is used.
					selected_rows = ds_raw_data.Tables(0).Select("meas_loc_UUID='" & pk_item("meas_loc_UUID").ToString.Replace("'", "''") & "'")
					If selected_rows.Length > 0 Then
						Dim m_data As String = selected_rows(0)("data").ToString

						pk_item(destination_column_name & "_temp") = m_data
					End If
				Next
				'now rename the column to alias the real column name
				If incoming_dataset.Tables(destination_table_name).Columns.Contains(destination_column_name) Then
					' The old column is dropped and the string column takes its name. Rows with no
					' match in the file end up DBNull even if the query had filled them, and the
					' column moves to the end of the table.
					incoming_dataset.Tables(destination_table_name).Columns.Remove(destination_column_name)
				End If

				'rename the string encoded to the raw_data column
				incoming_dataset.Tables(destination_table_name).Columns(destination_column_name & "_temp").ColumnName = destination_column_name

			End If

		Catch ex As Exception
		Finally
			' This runs on every path. After a successful rename no _temp column is left. After a
			' failure before the drop, the partly filled _temp column goes and the original column
			' stays as it was; the exception is swallowed.
			If incoming_dataset.Tables.Contains(destination_table_name) Then
				If incoming_dataset.Tables(destination_table_name).Columns.Contains(destination_column_name & "_temp") Then
					incoming_dataset.Tables(destination_table_name).Columns.Remove(destination_column_name & "_temp")
				End If
			End If
		End Try

	End Sub

#End Region
End Class
End Namespace
