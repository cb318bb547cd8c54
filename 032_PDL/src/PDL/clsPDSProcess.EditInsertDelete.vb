' Fetches test, schedule and user datasets through query definitions, and drives edit, insert and
' delete requests through XML definition files. The read methods share one pattern. A named
' query's parameter layout is loaded into level_2_param_array, one database-class method fills a
' DataSet, and several result sets are merged into one DataSet that is returned. The write methods
' first run Base64ToRaw on the listed column/table pairs, then load the definition element that
' matches the dataset's name. getFilteredDataset renames and retypes the columns, the key-array
' helpers count the flagged definition rows, and clsPDSCommon does the database work.
Imports System.Data.SqlClient
Imports System.Xml
Imports belmemex.util

Namespace PDL
Partial Public Class clsPDSProcess

	Public Function getTestProbeDataset(ByVal connection_string As String, ByVal incoming_params(,) As String, ByRef level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet
		' Built up front so the Finally block has something to close even when
		' initializeConnection throws; Close on a connection that never opened does not throw.
		Dim conn As SqlConnection = New SqlConnection
		Dim level_2_param_array(,) As Object = Nothing
		Dim testDS As DataSet = New DataSet

		Try
			conn = General.initializeConnection(connection_string)
			General.getQueryInfoFromXML("q_belmemex_test_probe", level_2_qry_xml, level_2_param_array)
			' The query fills testDS directly; row_count is not set here.
			_clsDBTest.q_belmemex_test_probe(conn, incoming_params, level_2_param_array, testDS)
			testDS.DataSetName = "Test Probe"
			Return testDS
		Catch ex As Exception
			ex.Source = "getTestProbeDataset"
			' Source names this method so the caller can tell which fetch failed before the
			' exception is rethrown.
			Throw ex
		Finally
			conn.Close()
		End Try
	End Function

	Public Function getTestLocationDatasetByAsset(ByVal connection_string As String, ByVal incoming_params(,) As String, ByRef level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet
		Dim conn As SqlConnection = New SqlConnection
		Dim level_2_param_array(,) As Object = Nothing
		Dim testDS As DataSet = New DataSet
		Dim testLocItemDS As DataSet = New DataSet
		Dim testLocsTable As DataTable
		Dim testLocItemParams(,) As String

		Try
			conn = General.initializeConnection(connection_string)
			General.getQueryInfoFromXML("q_belmemex_test_locations_by_asset_id", level_2_qry_xml, level_2_param_array)
			' Loads the location rows first; their test_loc_id values drive the per-location item
			' queries below.
			_clsDBTest.q_belmemex_test_locations_by_asset_id(conn, incoming_params, level_2_param_array, testDS)

			testLocsTable = testDS.Tables("q_belmemex_test_locations_by_asset_id")
			' The table only exists if the query produced it, so when it is missing the dataset
			' goes back with no item rows.
			If (Not testLocsTable Is Nothing) Then
				' A single parameter row of three slots: the name in slot 0 and the value in slot
				' 1, which changes per location. Slot 2 keeps the constant "1" for every call.
				ReDim testLocItemParams(0, 2)
				testLocItemParams(0, 0) = "test_loc_id"
				testLocItemParams(0, 2) = "1"

				' The item query's parameter layout is loaded once, before the loop, and reused
				' for every location, so level_2_param_array now describes the item query rather
				' than the location query.
				General.getQueryInfoFromXML("q_belmemex_test_loc_items_by_location", level_2_qry_xml, level_2_param_array)

				For Each drTestLocs As DataRow In testLocsTable.Rows()
					testLocItemParams(0, 1) = CStr(drTestLocs("test_loc_id"))
					' A fresh DataSet per location keeps rows already merged from earlier
					' locations from being merged a second time. For example, an asset with three
					' locations runs three item queries, and each one merges only its own rows
					' into testDS.
					testLocItemDS = New DataSet
					_clsDBTest.q_belmemex_test_loc_items_by_location(conn, testLocItemParams, level_2_param_array, testLocItemDS)
					testDS.Merge(testLocItemDS)
				Next

			End If

			testDS.DataSetName = "Test Locations"
			Return testDS
		Catch ex As Exception
			ex.Source = "getTestLocationDatasetByAsset"
			Throw ex
		Finally
			conn.Close()
		End Try
	End Function

	Protected Function getAsScheduleConfigDatasetTemplate(ByVal connection_string As String, ByVal incoming_params(,) As String, ByVal level_2_qry_xml As System.Xml.XmlDocument, ByRef row_count As String) As DataSet
		Dim returnDataSet As BelmemexDataset = New BelmemexDataset
		Dim holdingDataSet As BelmemexDataset = New BelmemexDataset
		Dim level_2_param_array(,) As Object = Nothing
		Dim conn As SqlConnection = New SqlConnection

		Try
			conn = initializeConnection(connection_string)

			getQueryInfoFromXML("q_belmemex_as_sched_config_list", level_2_qry_xml, level_2_param_array)
			' All three queries below share holdingDataSet: each result is renamed, merged into
			' returnDataSet, and then cleared before the next query runs.
			_clsDBSchedule.q_belmemex_as_sched_config_list(conn, incoming_params, level_2_param_array, holdingDataSet)
			' The table comes back named after the query, so it is renamed to the name the
			' schedule-config consumers look up.
			holdingDataSet.Tables("q_belmemex_as_sched_config_list").TableName = "as_schedule_config"
			If Not holdingDataSet.Tables("as_schedule_config").Columns.Contains("lc_ispending") Then
				' Added with no type, so the column is a String column. Later merges therefore see
				' the same column whether or not the query supplied it.
				holdingDataSet.Tables("as_schedule_config").Columns.Add("lc_ispending")
			End If
			returnDataSet.Merge(holdingDataSet)
			' Clear drops the rows but keeps the tables, so later merges carry these now-empty
			' tables along without adding rows.
			holdingDataSet.Clear()

			getQueryInfoFromXML("q_belmemex_as_sched_config_item_list", level_2_qry_xml, level_2_param_array)
			_clsDBSchedule.q_belmemex_as_sched_config_item_list(conn, incoming_params, level_2_param_array, holdingDataSet)
			holdingDataSet.Tables("q_belmemex_as_sched_config_item_list").TableName = "as_schedule_config_items"
			If Not holdingDataSet.Tables("as_schedule_config_items").Columns.Contains("lc_ispending") Then
				holdingDataSet.Tables("as_schedule_config_items").Columns.Add("lc_ispending")
			End If
			returnDataSet.Merge(holdingDataSet)
			holdingDataSet.Clear()

			getQueryInfoFromXML("q_belmemex_as_sched_config_items_on_as_sched_config_list", level_2_qry_xml, level_2_param_array)
			_clsDBSchedule.q_belmemex_as_sched_config_items_on_as_sched_config_list(conn, incoming_params, level_2_param_array, holdingDataSet)
			holdingDataSet.Tables("q_belmemex_as_sched_config_items_on_as_sched_config_list").TableName = "as_sched_config_items_on_as_sched_config"
			' Same rename-and-add-column step as above, written on a single line.
			If Not holdingDataSet.Tables("as_sched_config_items_on_as_sched_config").Columns.Contains("lc_ispending") Then holdingDataSet.Tables("as_sched_config_items_on_as_sched_config").Columns.Add("lc_ispending")
			returnDataSet.Merge(holdingDataSet)
			holdingDataSet.Clear()

		Catch ex As Exception
			ex.Source = "getAssetTemplate"
			Throw ex
		Finally
			conn.Close()
		End Try

		' Returned only after the connection is closed in Finally; any failure before this point
		' is rethrown instead.
		Return returnDataSet

	End Function


	''' <summary>
	''' For each table of update_data_dataset, counts the rows of the same-named table in
	''' selected_group_dataSet whose "key" value is "true". The result is an N-by-2 array of table
	''' name and count (as a string). The same-named table must exist, or the row loop dereferences
	''' Nothing.
	''' </summary>
	Private Function create2dArray(ByRef update_data_dataset As DataSet, ByRef selected_group_dataSet As DataSet) As String(,)
		Dim update_data_table As DataTable
		Dim selected_group_dataRow As DataRow
		Dim returnArray(,) As String
		Dim x As Integer
		Dim TableArrayList As ArrayList = New ArrayList
		Dim tableStruct As TableStruct
		Dim numberOfType As Integer

		For Each update_data_table In update_data_dataset.Tables

			tableStruct = New TableStruct
			numberOfType = 0

			For Each selected_group_dataRow In selected_group_dataSet.Tables(update_data_table.TableName).Rows

				' Only the exact value "true" counts; any other value, such as "false", is
				' skipped.
				If (selected_group_dataRow("key") = "true") Then
					numberOfType = numberOfType + 1


				End If

			Next

			tableStruct.tablename = update_data_table.TableName
			' Kept as a string because the result array is String(,). For example, key flags
			' true,false,true give "2".
			tableStruct.numberOfKey = numberOfType.ToString

			TableArrayList.Add(tableStruct)

		Next

		' With no tables the upper bound is -1, which yields an array with no rows rather than an
		' error.
		ReDim returnArray(TableArrayList.Count - 1, 1)
		For x = 0 To TableArrayList.Count - 1 Step 1
			tableStruct = TableArrayList.Item(x)
			returnArray(x, 0) = tableStruct.tablename
			returnArray(x, 1) = tableStruct.numberOfKey
		Next
		Return returnArray
	End Function

	''' <summary>
	''' Same as create2dArray, except that the flag column to test is passed in as key_type instead
	''' of being fixed to "key".
	''' </summary>
	Private Function createKeyArray(ByRef update_data_dataset As DataSet, ByRef selected_group_dataSet As DataSet, ByVal key_type As String) As String(,)
		Dim update_data_table As DataTable
		Dim selected_group_dataRow As DataRow
		Dim returnArray(,) As String
		Dim x As Integer
		Dim TableArrayList As ArrayList = New ArrayList
		Dim tableStruct As TableStruct
		Dim numberOfType As Integer

		For Each update_data_table In update_data_dataset.Tables

			tableStruct = New TableStruct
			numberOfType = 0

			For Each selected_group_dataRow In selected_group_dataSet.Tables(update_data_table.TableName).Rows

				If (selected_group_dataRow(key_type) = "true") Then
					numberOfType = numberOfType + 1
				End If

			Next

			tableStruct.tablename = update_data_table.TableName
			tableStruct.numberOfKey = numberOfType.ToString
			TableArrayList.Add(tableStruct)


		Next

		ReDim returnArray(TableArrayList.Count - 1, 1)
		For x = 0 To TableArrayList.Count - 1 Step 1
			tableStruct = TableArrayList.Item(x)
			returnArray(x, 0) = tableStruct.tablename
			returnArray(x, 1) = tableStruct.numberOfKey

		Next
		Return returnArray
	End Function

	''' <summary>
	''' Like createKeyArray, but also records where the flagged rows sit. The result has four
	''' columns: table name, the position of the first flagged row, the count of flagged rows, and
	''' the position of a flagged row that is also marked dynamic_key. Positions count every
	''' definition row, flagged or not.
	''' </summary>
	Private Function createKeyArrayForInsert(ByRef insert_data_dataset As DataSet, ByRef selected_group_dataSet As DataSet, ByVal key_type_array As String) As String(,)
		Dim insert_data_table As DataTable
		Dim selected_group_dataRow As DataRow
		Dim returnArray(,) As String
		Dim x As Integer
		Dim TableArrayList As ArrayList = New ArrayList
		Dim tableStruct As TableStruct
		Dim numberOfType As Integer
		Dim position As Integer

		For Each insert_data_table In insert_data_dataset.Tables

			tableStruct = New TableStruct
			numberOfType = 0
			' Reset per table because positions are row indices within one definition table.
			position = 0

			For Each selected_group_dataRow In selected_group_dataSet.Tables(insert_data_table.TableName).Rows


				If (selected_group_dataRow(key_type_array) = "true") Then
					' Only the first flagged row sets the start position; gaps between later
					' flagged rows are not recorded.
					If (numberOfType = 0) Then
						' When no row is flagged, this and dynamicKeyPosition keep whatever a new
						' TableStruct holds.
						tableStruct.startPositionOfKey = position.ToString
					End If
					' dynamic_key is checked only on flagged rows, and a later match overwrites an
					' earlier one, so the last such row wins. For example, flags
					' false,true,true,false with dynamic_key on row 2 give ("t","1","2","2").
					If (selected_group_dataRow("dynamic_key") = "true") Then
						tableStruct.dynamicKeyPosition = position.ToString
					End If
					numberOfType = numberOfType + 1
				End If
				' Advances for every row, so that positions match the column order
				' getFilteredDataset builds from the same definition rows.
				position = position + 1

			Next

			tableStruct.tablename = insert_data_table.TableName
			tableStruct.numberOfKey = numberOfType.ToString
			TableArrayList.Add(tableStruct)


		Next

		ReDim returnArray(TableArrayList.Count - 1, 3)
		For x = 0 To TableArrayList.Count - 1 Step 1
			tableStruct = TableArrayList.Item(x)
			returnArray(x, 0) = tableStruct.tablename
			returnArray(x, 1) = tableStruct.startPositionOfKey
			returnArray(x, 2) = tableStruct.numberOfKey
			returnArray(x, 3) = tableStruct.dynamicKeyPosition
		Next
		Return returnArray
	End Function

	Private Sub filterColumns(ByRef update_data_dataset As DataSet, ByRef update_data_def_dataset As DataSet, ByRef table_and_keys_list_array(,) As String, ByRef foreign_keys_list_array(,) As String)
		Dim filtered_update_data_dataset As DataSet
		Dim new_update_data_dataset As DataSet = New DataSet


		Try
			' The filtered dataset holds only tables that appear in both the data and the
			' definition. Because of that, every table iterated by createKeyArrayForInsert has a
			' same-named definition table in the copy.
			filtered_update_data_dataset = getFilteredDataset(update_data_dataset, update_data_def_dataset)

			' With an empty definition, both key arrays are left as the caller passed them, and
			' the caller's dataset is still replaced by the empty filtered one.
			If (update_data_def_dataset.Tables.Count > 0) Then
				new_update_data_dataset = update_data_def_dataset.Copy()
				' Called twice over the same definition copy: once for primary-key flags and once
				' for foreign-key flags.
				table_and_keys_list_array = createKeyArrayForInsert(filtered_update_data_dataset, new_update_data_dataset, "key")
				foreign_keys_list_array = createKeyArrayForInsert(filtered_update_data_dataset, new_update_data_dataset, "foreign_key")

			End If

			' The parameter is ByRef, so the caller's reference now points at the filtered dataset
			' instead of the incoming one.
			update_data_dataset = filtered_update_data_dataset


		Catch ex As Exception
			Throw
		End Try

	End Sub

	''' <summary>
	''' Overload for edit and delete, which need only the key array and not the foreign-key array.
	''' </summary>
	Private Sub filterColumns(ByRef update_data_dataset As DataSet, ByRef update_data_def_dataset As DataSet, ByRef table_and_keys_list_array(,) As String)
		Dim filtered_update_data_dataset As DataSet
		Dim new_update_data_dataset As DataSet = New DataSet


		Try

			filtered_update_data_dataset = getFilteredDataset(update_data_dataset, update_data_def_dataset)

			If (update_data_def_dataset.Tables.Count > 0) Then
				new_update_data_dataset = update_data_def_dataset.Copy()
				' Uses createKeyArray, so only table names and key counts come back, with no key
				' positions.
				table_and_keys_list_array = createKeyArray(filtered_update_data_dataset, new_update_data_dataset, "key")
			End If

			update_data_dataset = filtered_update_data_dataset

		Catch ex As Exception
			Throw
		End Try



	End Sub


	''' <summary>
	''' Builds a new dataset with the same name. It holds one table per definition table that also
	''' exists in the data, and one column per definition row, in row order. Each column is named
	''' col_name and is filled from the data column named alias_name. Data tables that have no
	''' definition are dropped.
	''' </summary>
	Private Function getFilteredDataset(ByVal update_data_dataset As DataSet, ByVal update_data_def_dataset As DataSet) As DataSet
		Dim filtered_update_data_dataset As DataSet = New DataSet(update_data_dataset.DataSetName)
		Dim filtered_update_data_dataset_datarow As DataRow
		Dim table_definition_table As DataTable
		Dim filtered_update_data_dataset_datatable As DataTable
		Dim column_name_list_arraylist As ArrayList
		Dim column_alias_list_arraylist As ArrayList
		Dim table_definition_datarow As DataRow
		Dim filtered_update_column_name As String
		Dim filtered_update_alias_name As String
		Dim new_filtered_update_data_dataset_datacolumn As DataColumn
		Dim column_counter As Integer

		If update_data_def_dataset.Tables.Count > 0 Then
			For Each table_definition_table In update_data_def_dataset.Tables
				If update_data_dataset.Tables.Contains(table_definition_table.TableName) Then
					filtered_update_data_dataset_datatable = New DataTable(table_definition_table.TableName)
					column_name_list_arraylist = New ArrayList
					column_alias_list_arraylist = New ArrayList

					For Each table_definition_datarow In table_definition_table.Rows
						filtered_update_column_name = CStr(table_definition_datarow("col_name"))
						filtered_update_alias_name = CStr(table_definition_datarow("alias_name"))
						' The column is created even when the data lacks the alias column; in that
						' case it keeps the default String type and its values stay null.
						new_filtered_update_data_dataset_datacolumn = New DataColumn(filtered_update_column_name)

						If update_data_dataset.Tables(table_definition_table.TableName).Columns.Contains(filtered_update_alias_name) Then
							' A "guid" datatype forces System.Guid on the column. Any other
							' datatype copies the type of the source column.
							If table_definition_datarow("datatype") = "guid" Then
								new_filtered_update_data_dataset_datacolumn.DataType = Type.GetType("System.Guid")
							Else
								new_filtered_update_data_dataset_datacolumn.DataType = update_data_dataset.Tables(table_definition_table.TableName).Columns(filtered_update_alias_name).DataType
							End If
						End If
						' The two lists stay index-aligned, and the row copy below relies on that
						' to map each alias back to its col_name.
						column_name_list_arraylist.Add(filtered_update_column_name)
						column_alias_list_arraylist.Add(filtered_update_alias_name)
						filtered_update_data_dataset_datatable.Columns.Add(new_filtered_update_data_dataset_datacolumn)

					Next
					filtered_update_data_dataset.Tables.Add(filtered_update_data_dataset_datatable)

					For Each update_data_dataset_datarow As DataRow In update_data_dataset.Tables(table_definition_table.TableName).Rows
						filtered_update_data_dataset_datarow = filtered_update_data_dataset.Tables(table_definition_table.TableName).NewRow()
						For column_counter = 0 To column_name_list_arraylist.Count - 1

							' Re-checked per value so that definition columns with no source
							' column are skipped instead of raising an error. For example, a
							' definition row with col_name "asset_id" and alias "id" copies data
							' column "id" into "asset_id".
							If update_data_dataset.Tables(table_definition_table.TableName).Columns.Contains(CStr(column_alias_list_arraylist.Item(column_counter))) Then
								filtered_update_data_dataset_datarow(column_name_list_arraylist.Item(column_counter)) = update_data_dataset_datarow(column_alias_list_arraylist.Item(column_counter))
							End If

						Next
						filtered_update_data_dataset.Tables(table_definition_table.TableName).Rows.Add(filtered_update_data_dataset_datarow)
					Next
				End If

			Next

		End If

		Return filtered_update_data_dataset


	End Function

	Friend Sub editDB(ByVal connection_string As String, ByVal update_data_dataset As DataSet)
		Dim update_def_doc As XmlDocument
		Dim xmltextreader As XmlTextReader
		Dim update_def_dataset As DataSet
		Dim update_def_string As String
		Dim table_and_key_list_array(,) As String = Nothing

		Try
			' Each call names a column and then a table. The conversions run before filtering, so
			' the definitions and the database see the converted values.
			Base64ToRaw(update_data_dataset, "raw_data", "belmemex_sp_raw_data")
			Base64ToRaw(update_data_dataset, "data_value", "belmemex_watch_list")
			Base64ToRaw(update_data_dataset, "data_value", "aa_user_global")
			Base64ToRaw(update_data_dataset, "data_value", "aa_asset")
			Base64ToRaw(update_data_dataset, "data_value", "messages")
			Base64ToRaw(update_data_dataset, "data_value", "db_info")
			Base64ToRaw(update_data_dataset, "image_data", "msg_blob_data")
			Base64ToRaw(update_data_dataset, "rights", "agent_group")
			Base64ToRaw(update_data_dataset, "data_value", "site_schedule")
			Base64ToRaw(update_data_dataset, "schedule_detail", "as_schedule_config_items")
			Base64ToRaw(update_data_dataset, "schedule_detail", "as_schedule")
			Base64ToRaw(update_data_dataset, "data_value", "segment_rt_configs")
			Base64ToRaw(update_data_dataset, "lc_default_message", "as_schedule")
			Base64ToRaw(update_data_dataset, "lc_default_message", "as_schedule_config_items")
			Base64ToRaw(update_data_dataset, "data_value", "belmemex_calibration_values")
			Base64ToRaw(update_data_dataset, "data_value", "agent_profile")
			Base64ToRaw(update_data_dataset, "acm_data_value", "db_info")
			Base64ToRaw(update_data_dataset, "data_value", "belmemex_agent")
			Base64ToRaw(update_data_dataset, "data_value", "eam_history")
			Base64ToRaw(update_data_dataset, "data_value", "eac_task_queue")
			Base64ToRaw(update_data_dataset, "data_value", "eam_test_queue")
			Base64ToRaw(update_data_dataset, "data_value", "eac_task_package")
			Base64ToRaw(update_data_dataset, "data_value", "belmemex_test_event_channel_test_setup")
			Base64ToRaw(update_data_dataset, "data_value", "eam_schedule")

			Base64ToRaw(update_data_dataset, "data_value", "eam_schedule_template")
			Base64ToRaw(update_data_dataset, "data_value", "eam_configuration_template")
			update_def_doc = New XmlDocument
			' Loaded fresh on every call from the location UpdateDefLocation returns.
			update_def_doc.Load(UpdateDefLocation())

			update_def_dataset = New DataSet()

			' Takes the first element whose tag equals the dataset name. If no element matches,
			' Item(0) is Nothing and OuterXml throws.
			update_def_string = update_def_doc.GetElementsByTagName(update_data_dataset.DataSetName).Item(0).OuterXml

			xmltextreader = New XmlTextReader(update_def_string, XmlNodeType.Document, Nothing)

			' ReadXml infers the definition tables from the child elements, giving rows with
			' col_name, alias_name, datatype and flag columns such as key.
			update_def_dataset.ReadXml(xmltextreader)

			' Replaces update_data_dataset with its filtered form and fills the key-count array
			' for the edit.
			filterColumns(update_data_dataset, update_def_dataset, table_and_key_list_array)

			' A new connection is opened for this call and handed to clsPDSCommon.editDB along
			' with the definition.
			clsPDSCommon.editDB(initializeConnection(connection_string), update_data_dataset, update_def_dataset, table_and_key_list_array)
		Catch ex As Exception
			Throw ex
		End Try
	End Sub

	Friend Function insertIntoDB(ByVal connection_string As String, ByVal insert_data_dataset As DataSet, Optional ByVal ent_id As String = "", Optional ByVal site_id As String = "", Optional ByVal r_sstat_type_code As String = "1") As Object
		Dim insert_def_doc As XmlDocument
		Dim xmltextreader As XmlTextReader
		Dim insert_def_dataset As DataSet
		Dim insert_def_string As String
		Dim table_and_key_dataset(,) As String = Nothing
		Dim foreign_keys_list(,) As String = Nothing

		' A dataset that fails isValidDataset ends the insert before any conversion or definition
		' loading, and Nothing is returned.
		If Not isValidDataset(insert_data_dataset) Then
			Return Nothing
		End If


		Try
			' This list differs from the edit list; for example, it also covers
			' as_schedule_config, belmemex_ms_templates and event_message.
			Base64ToRaw(insert_data_dataset, "raw_data", "belmemex_sp_raw_data")
			Base64ToRaw(insert_data_dataset, "data_value", "belmemex_watch_list")
			Base64ToRaw(insert_data_dataset, "data_value", "aa_user_global")
			Base64ToRaw(insert_data_dataset, "data_value", "aa_asset")
			Base64ToRaw(insert_data_dataset, "data_value", "messages")
			Base64ToRaw(insert_data_dataset, "image_data", "msg_blob_data")
			Base64ToRaw(insert_data_dataset, "schedule_detail", "as_schedule_config_items")
			Base64ToRaw(insert_data_dataset, "schedule_detail", "as_schedule_config")
			Base64ToRaw(insert_data_dataset, "schedule_detail", "as_sched_config_list")
			Base64ToRaw(insert_data_dataset, "schedule_detail", "as_schedule")
			Base64ToRaw(insert_data_dataset, "data_value", "site_schedule")
			Base64ToRaw(insert_data_dataset, "data_value", "segment_rt_configs")
			Base64ToRaw(insert_data_dataset, "lc_default_message", "as_schedule")
			Base64ToRaw(insert_data_dataset, "lc_default_message", "as_schedule_config_items")
			Base64ToRaw(insert_data_dataset, "data_value", "belmemex_calibration_values")
			Base64ToRaw(insert_data_dataset, "data_value", "agent_profile")
			Base64ToRaw(insert_data_dataset, "image_data", "belmemex_ms_templates")
			Base64ToRaw(insert_data_dataset, "data_value", "belmemex_agent")
			Base64ToRaw(insert_data_dataset, "data_value", "eam_history")
			Base64ToRaw(insert_data_dataset, "data_value", "eac_task_queue")
			Base64ToRaw(insert_data_dataset, "data_value", "eam_test_queue")
			Base64ToRaw(insert_data_dataset, "data_value", "eac_task_package")
			Base64ToRaw(insert_data_dataset, "data_value", "belmemex_test_event_channel_test_setup")
			Base64ToRaw(insert_data_dataset, "data_value", "eam_schedule")
			Base64ToRaw(insert_data_dataset, "data_value", "eam_schedule_template")
			Base64ToRaw(insert_data_dataset, "data_value", "event_message")
			Base64ToRaw(insert_data_dataset, "rights", "agent_group")
			Base64ToRaw(insert_data_dataset, "data_value", "eam_configuration_history")
			Base64ToRaw(insert_data_dataset, "data_value", "eam_configuration_template")

			insert_def_doc = New XmlDocument
			insert_def_doc.Load(InsertDefLocation())

			insert_def_dataset = New DataSet()

			insert_def_string = insert_def_doc.GetElementsByTagName(insert_data_dataset.DataSetName).Item(0).OuterXml

			xmltextreader = New XmlTextReader(insert_def_string, XmlNodeType.Document, Nothing)

			insert_def_dataset.ReadXml(xmltextreader)

			' The four-argument overload also yields foreign-key positions, which the insert needs
			' along with the primary-key start, count and dynamic position.
			filterColumns(insert_data_dataset, insert_def_dataset, table_and_key_dataset, foreign_keys_list)

			' ent_id, site_id and r_sstat_type_code pass through unchanged, and the result of
			' clsPDSCommon.insertIntoDB is returned as is.
			Dim x As Object = clsPDSCommon.insertIntoDB(initializeConnection(connection_string), insert_data_dataset, insert_def_dataset, table_and_key_dataset, foreign_keys_list, ent_id, site_id, r_sstat_type_code)

			Return x

		Catch ex As Exception
			Throw ex
		End Try

	End Function

	Friend Sub deleteFromDB(ByVal connection_string As String, ByVal delete_dataset As DataSet)
		Dim delete_def_doc As XmlDocument = New XmlDocument
		Dim xmltextreader As XmlTextReader
		Dim delete_def_dataset As DataSet = New DataSet()
		Dim node_list As XmlNodeList
		Dim delete_def_string As String
		Dim table_and_key_list_array(,) As String = Nothing


		Try
			' Unlike edit and insert, delete runs no Base64ToRaw conversion and no validity check.
			delete_def_doc.Load(DeleteDefLocation())
			node_list = delete_def_doc.GetElementsByTagName(delete_dataset.DataSetName)

			' Throws if the definition file has no element named after delete_dataset.
			delete_def_string = node_list.Item(0).OuterXml

			xmltextreader = New XmlTextReader(delete_def_string, XmlNodeType.Document, Nothing)

			delete_def_dataset.ReadXml(xmltextreader)

			' After this call, delete_dataset holds only the definition's columns, renamed to
			' col_name.
			filterColumns(delete_dataset, delete_def_dataset, table_and_key_list_array)
			clsPDSCommon.deleteFromDB(initializeConnection(connection_string), delete_dataset, delete_def_dataset, table_and_key_list_array)
		Catch ex As Exception
			Throw ex
		End Try
	End Sub

	Function getUserAAByModel(ByVal connection_string As String, ByVal incoming_params(,) As Object, ByVal level_2_qry_xml As XmlDocument, ByRef return_dataset As DataSet) As Integer
		Dim level_2_param_array(,) As Object = Nothing
		Dim conn As SqlConnection = Nothing
		Try
			' The query layout is loaded before the connection opens, so a missing query
			' definition fails without opening a connection.
			getQueryInfoFromXML("q_belmemex_aa_user_by_model", level_2_qry_xml, level_2_param_array)
			conn = initializeConnection(connection_string)
			' Returns the query method's integer result; the rows go into the caller's
			' return_dataset.
			Return _clsDBTest.q_belmemex_aa_user_by_model(conn, incoming_params, level_2_param_array, return_dataset)
		Catch ex As Exception
			ex.Source = "getUserAAByModel"
			Throw
		Finally
			' conn starts as Nothing, so it is closed only if initializeConnection returned one.
			If conn IsNot Nothing Then conn.Close()
		End Try
	End Function

	Function getUserTSByModel(ByVal connection_string As String, ByVal incoming_params(,) As Object, ByVal level_2_qry_xml As XmlDocument, ByRef return_dataset As DataSet) As Integer
		Dim level_2_param_array(,) As Object = Nothing
		Dim conn As SqlConnection = Nothing
		' One scratch dataset is reused for all five queries, and each result is merged into the
		' caller's return_dataset, which must not be Nothing.
		Dim local_dataset As DataSet = New DataSet
		Try

			conn = initializeConnection(connection_string)
			getQueryInfoFromXML("q_belmemex_ts_user_global_by_model", level_2_qry_xml, level_2_param_array)
			_clsDBTest.q_belmemex_ts_user_global_by_model(conn, incoming_params, level_2_param_array, local_dataset)
			return_dataset.Merge(local_dataset)
			' Clear keeps the scratch tables but drops their rows, so each later merge adds only
			' the newest query's rows.
			local_dataset.Clear()

			getQueryInfoFromXML("q_belmemex_ts_user_global_num_data_by_model", level_2_qry_xml, level_2_param_array)
			_clsDBTest.q_belmemex_ts_user_global_num_data_by_model(conn, incoming_params, level_2_param_array, local_dataset)
			return_dataset.Merge(local_dataset)
			local_dataset.Clear()


			getQueryInfoFromXML("q_belmemex_ts_user_probe_by_model", level_2_qry_xml, level_2_param_array)
			_clsDBTest.q_belmemex_ts_user_probe_by_model(conn, incoming_params, level_2_param_array, local_dataset)
			return_dataset.Merge(local_dataset)
			local_dataset.Clear()

			getQueryInfoFromXML("q_belmemex_ts_user_test_location_by_model", level_2_qry_xml, level_2_param_array)
			_clsDBTest.q_belmemex_ts_user_test_location_by_model(conn, incoming_params, level_2_param_array, local_dataset)
			return_dataset.Merge(local_dataset)
			local_dataset.Clear()

			getQueryInfoFromXML("q_belmemex_ts_list_values", level_2_qry_xml, level_2_param_array)
			' The list-values query ignores the incoming parameters and is given an empty
			' parameter array instead.
			_clsDBTest.q_belmemex_ts_list_values(conn, New String(,) {}, level_2_param_array, local_dataset)
			return_dataset.Merge(local_dataset)
			local_dataset.Clear()

		Catch ex As Exception
			ex.Source = "getUserTSByModel"
			Throw
		Finally
			If conn IsNot Nothing Then conn.Close()
		End Try
	End Function

End Class
End Namespace
