' Validates an imported asset package against its asset-type template and merges an exported
' single asset into the asset currently selected in the UI. The merge unpacks the package into a
' temp folder, checks its database version, reads the asset dataset and confirms the asset type
' matches the selection. If the asset already exists and is the merge target, tests are imported
' straight into it. Otherwise a temporary asset is built, its tests are merged into the target,
' and it is then removed. _importPDPDBVersion is set by TestPackageVersion and read by the
' required-field check and by getTestLocUpdateRef, so the version test must run first.
Imports System.Collections.Generic
Imports System.Data
Imports System.IO
Imports System.Linq
Imports DataSync.Debug
Imports DataSync.belmemex.datasync
Imports belmemex.util

Partial Public Class clsImportExport

#Region "Validation/Cleanup Import Methods"

    ''' <summary>
    ''' After reading the PDP Template, check certain fields which must have a value to be valid.
    ''' </summary>
    ''' <param name="import_asset_dataset">The contents of the file being imported</param>
    ''' <param name="asset_template_dataset">The template for the assets, including fields which are required.</param>
    Public Function checkPDPAgainstRequiredFields(ByVal import_asset_dataset As DataSet,
                                                                  ByRef asset_template_dataset As DataSet,
                                                                  ByRef missing_anc_type_codes As List(Of missingNumCharEntry), Optional ByVal bypass_table_names() As String = Nothing, Optional ByVal bypass_table_ids() As String = Nothing) As Boolean

		Dim asset_alarms_text_passed As Boolean
		Dim asset_alarms_numeric_passed As Boolean
		Dim num_char_aliases As New List(Of String)
		Dim num_char_codes As New List(Of String)

		Dim check_succeeded As Boolean = True
		Try
			' The template is chosen by the as_type_code of the first asset row, so the import
			' must hold at least one asset row. The template is also handed back to the caller
			' through the ByRef parameter.
			asset_template_dataset = _pdo.getAssetTemplateByAsType(import_asset_dataset.Tables("asset").Rows(0)("as_type_code").ToString)

			'Check text alarms
			num_char_aliases.Add("asset_chr_data")
			' The alias and code lists are passed as the bypass name and id lists of
			' compareNumCharReqFieldsWithData, which pairs them by index: table "asset_chr_data"
			' with code "14".
			num_char_codes.Add("14")

			asset_alarms_text_passed = compareNumCharReqFieldsWithData(import_asset_dataset.Tables("asset_chr_data"),
																		 asset_template_dataset.Tables("asset_chr_tmp"),
																		 missing_anc_type_codes,
																		 num_char_aliases,
																		 num_char_codes)

			'Check numeric alarms
			num_char_aliases.Clear()
			' The lists are cleared so the text pairs are not carried into the numeric check.
			num_char_codes.Clear()
			num_char_aliases.Add("asset_num_data")
			num_char_codes.Add("16")

			' Only the major part before the first dot is compared. For example, "1037.4" gives
			' 1037, which is below 1038, so codes "20" and "21" are added as further pairs for
			' asset_num_data. An empty or non-numeric version makes CInt throw, and the catch then
			' fails the check.
			If CInt(_importPDPDBVersion.Split("."c)(0)) < 1038 Then
				num_char_aliases.Add("asset_num_data")
				num_char_codes.Add("20")
				num_char_aliases.Add("asset_num_data")
				num_char_codes.Add("21")
			End If

			' Both checks always run, so missing entries from the text and numeric tables all
			' accumulate in missing_anc_type_codes before the result is combined.
			asset_alarms_numeric_passed = compareNumCharReqFieldsWithData(import_asset_dataset.Tables("asset_num_data"),
																			asset_template_dataset.Tables("asset_num_tmp"),
																			missing_anc_type_codes,
																			num_char_aliases,
																			num_char_codes)

			'process return values
			If (Not asset_alarms_text_passed Or Not asset_alarms_numeric_passed) Then check_succeeded = False
		Catch ex As Exception
            DisplayError(ex)
			' Any exception, including a missing table or asset row, makes the whole check fail
			' after the error is shown.
			check_succeeded = False
		End Try

		Return check_succeeded
	End Function

    ''' <summary>
    ''' Compare the data in the inports datatable with the template for required and required conditional fields.
    ''' </summary>
    Public Function compareNumCharReqFieldsWithData(ByVal pdp_datatable As DataTable,
                                                       ByVal template_datatable As DataTable,
                                                       ByRef return_missing_anc_type_codes As List(Of missingNumCharEntry),
                                                       Optional ByVal bypass_table_names As List(Of String) = Nothing,
                                                       Optional ByVal bypass_table_ids As List(Of String) = Nothing) As Boolean

		Dim missing_anc_type_code As missingNumCharEntry

		Dim template_rows_required_datatable() As DataRow
		Dim template_rows_conditional_datatable() As DataRow

		' Text tables are keyed by ac_type_code and numeric tables by an_type_code. The column is
		' detected from the imported table rather than passed in.
		Dim num_char_name_table_column As String = "ac_type_code"
		Dim found_records As DataRow()

		' The result stays False if the template Select throws. It becomes True only once the
		' required rows are fetched, and any single unmet field turns it False again.
		Dim check_succeeded As Boolean = False
		Try
			If Not pdp_datatable.Columns.Contains(num_char_name_table_column) Then
				num_char_name_table_column = "an_type_code"
			End If

			' Only template rows flagged required=1 are checked. The conditional array declared
			' above is never filled here.
			template_rows_required_datatable = template_datatable.Select("required=1")
			check_succeeded = True

			For Each template_row As DataRow In template_rows_required_datatable
				' The code is concatenated unquoted into the filter, so it is compared as a
				' number. Only the first matching imported row is examined below.
				found_records = pdp_datatable.Select(num_char_name_table_column & "=" & template_row(num_char_name_table_column))

				If num_char_name_table_column = "an_type_code" Then
					' The entry is built before the value is checked so it can be reported if the
					' field fails. The final flag is False for numeric entries and True for text
					' entries.
					missing_anc_type_code = New missingNumCharEntry(template_row("an_db_site"),
																	  template_row("an_db_id"),
																	  template_row("an_type_code"),
																	  template_row("eu_db_site"),
																	  template_row("eu_db_id"),
																	  template_row("eu_type_code"),
																	  template_row("belmemex_point_name"),
																	  False)
				Else
					missing_anc_type_code = New missingNumCharEntry(template_row("ac_db_site"),
																	  template_row("ac_db_id"),
																	  template_row("ac_type_code"),
																	  template_row("eu_db_site"),
																	  template_row("eu_db_id"),
																	  template_row("eu_type_code"),
																	  template_row("belmemex_point_name"),
																	  True)
				End If

				Dim required_field_missing As Boolean = False
				If found_records.Length > 0 Then
					' Rows returned by Select belong to pdp_datatable, so the truncation below
					' edits the caller's imported dataset in place. For text fields max_value acts
					' as a character length: with max_value 10, a 14-character value is cut to its
					' first 10 characters and still passes.
					If found_records(0)("data_value") IsNot DBNull.Value Then
						If num_char_name_table_column = "ac_type_code" Then
							'see if the value is greater than the max character length of the field
							If found_records(0)("data_value").ToString.Length > template_row("max_value") Then
								'truncate the value to the proper length
								found_records(0)("data_value") = found_records(0)("data_value").ToString.Substring(0, template_row("max_value"))
							End If
						Else
							'check the numeric value to see if they are within their ranges;otherwise, throw a failed check
							If Not (found_records(0)("data_value") >= template_row("min_value") _
						   And found_records(0)("data_value") <= template_row("max_value")) Then
								' Numeric values must fall within min_value and max_value
								' inclusive. For example, 5 passes with a range of 0 to 10, but 12
								' is reported as missing.
								required_field_missing = True
							End If
						End If
					Else
						'only concerned if this happens on text fields;skip eus, min, max, etc.
						If Not (missing_anc_type_code.anc_type_code = 20 Or missing_anc_type_code.anc_type_code = 21) Then
							' A null value counts as missing for every code except 20 and 21,
							' which may be left empty.
							required_field_missing = True
						End If
					End If
				Else
					' A required template code with no matching imported row is always treated as
					' missing.
					required_field_missing = True
				End If

				If required_field_missing Then
					Dim bypass As Boolean = True
					'see if this thing can be bypassed, otherwise add it to the list of missing things to fix
					If bypass_table_names IsNot Nothing Then
						For i As Integer = 0 To (bypass_table_names.Count - 1)
							' Names are compared case-insensitively with the imported table's
							' name. Each name is paired with the id at the same index, so
							' bypass_table_ids must hold at least as many items as
							' bypass_table_names.
							If (bypass_table_names(i).ToLower = pdp_datatable.TableName.ToLower) And (bypass_table_ids(i) = template_row(num_char_name_table_column)) Then
								bypass = False
								Exit For
							End If
						Next
					End If

					' The entry is reported and the check fails unless a name/id pair matched in
					' the loop above. With no bypass lists, every missing field is reported.
					If bypass Then
						return_missing_anc_type_codes.Add(missing_anc_type_code)
						check_succeeded = False
					End If
				End If
			Next
		Catch ex As Exception
            DisplayError(ex)
			check_succeeded = False
		End Try

		Return check_succeeded
	End Function

	''' <summary>
	''' Removes the asset given by site and UUID and returns the result of removeAsset. It returns
	''' -1 if removal throws.
	''' </summary>
	Public Function cleanUpFailedImport(ByVal asset_org_site As String, ByVal asset_uuid As String) As Integer

		Dim return_code As Integer = 1
		Try
			return_code = _pdo.removeAsset(asset_org_site, asset_uuid)
		Catch ex As Exception
            DisplayError(ex, "Cleaning up failed import error")
			return_code = -1
		End Try

		Return return_code
	End Function

	Public Function TempDir() As String
		' If no source folder is set, work happens in a Temp folder under the assembly location.
		If _sourceFolder = "" Then
			Return Path.Combine(_assemblyLocation, "Temp")
		End If
		Return _sourceFolder
	End Function

	Public Function BuildTempPath(ByVal file_name As String) As String
		Return Path.Combine(TempDir(), file_name)
	End Function

	Private Function TestPackageVersion(Optional ByVal source_directory As String = "") As Boolean
		If source_directory = "" Then
			source_directory = TempDir()
		End If
		' Reading the package version here sets _importPDPDBVersion as a side effect. The
		' controller then decides whether the package may run against the current database
		' version.
		Dim controller As New ImportVersionController(source_directory, New CannotImportHigherVersionUserPrompt())
		_importPDPDBVersion = controller.IntendedDatabaseVersion
		Return controller.ShouldAllowImportToRun(_ui.activeselection.currentdbversion)
	End Function

    Private Sub RunImportFailureCleanup(ByRef progress_bar_container As FormImportExportProgress)
        ' Shared exit path for a rejected package: it empties the temp folder, fills the progress
        ' bar and shows "Cancelled!".
        FilesControl.ClearFolder(TempDir())
        progress_bar_container.ProgressBar.Value = progress_bar_container.ProgressBar.Maximum
        progress_bar_container.lblMessage.Text = MultiLang.Translate("Cancelled!")
        ' DoEvents lets the form repaint the final bar and text before the one-second pause and
        ' hide.
        System.Windows.Forms.Application.DoEvents()
        pause(1000)
        progress_bar_container.Hide()
        MessageBox.Show(MultiLang.Translate("The asset was not imported."), MultiLang.Translate("Single Asset Import Status"), MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

#End Region

#Region "Merge"
    Public Function belmemexSingleAssetImportMerge(ByVal to_asset_org_site As String,
                                                  ByVal to_asset_uuid As String,
                                                  ByVal file_path As String,
                                                  ByRef progress_bar_container As FormImportExportProgress,
                                                  Optional ByRef import_logging As clsLogging = Nothing) As Boolean
        ' Merges one exported asset package at file_path into the asset identified by
        ' to_asset_org_site and to_asset_uuid. It returns True only when the whole import and
        ' merge finishes.
        progress_bar_container.setupDisplayImportForm()

        Dim asset_manager As Object = _ui.getComponentRef("AssetManager")

        ' A single UTC timestamp with a nine-digit zero fraction appended is used for every audit
        ' stamp of this import, so all imported rows share one update time.
        Dim imported_measlocid_updated_ts As String = General.convertTestDateTime(Now.ToUniversalTime()) & ".000000000"

        Dim override_last_data_tstmp As Boolean = False
        ' This is set just before the temporary asset is first written, so the catch block removes
        ' a temp asset only if one may exist.
        Dim temp_asset_created As Boolean = False

        Dim import_eus_datatable As New DataTable

        Dim source_org_site As String = ""
        Dim source_org_id As Integer
        Dim source_uuid As String = ""
        Dim source_db_site As String
        Dim source_db_id As Integer
        Dim source_type_code As Integer
        Dim source_active_session As Integer
        Dim source_tag As String
        Dim temp_import_info As FileInfo

        Try

            temp_import_info = New FileInfo(file_path)
            If import_logging Is Nothing Then
                import_logging = New clsLogging(temp_import_info.Name)
            End If

            progress_bar_container.ProgressBar.Minimum = 0
            progress_bar_container.Text = MultiLang.Translate("Single Asset Import - In Progress")
            progress_bar_container.lblMessage.Text = MultiLang.Translate("Unpacking Data...")

            System.Windows.Forms.Application.DoEvents()

            import_logging.add("Unpacking Data")
            ' The temp folder is emptied first so that files from an earlier package cannot be
            ' read as part of this one.
            FilesControl.ClearFolder(TempDir())

            import_logging.add("Extracting PDP file data")
            FilesControl.Unzip(file_path, TempDir())

            'test version if possible to import in this database version
            If Not TestPackageVersion() Then
                import_logging.add("This version is not allowed to be imported")
                RunImportFailureCleanup(progress_bar_container)
                Return False
            End If

            Dim import_asset_dataset As New DataSet
            ' The schema is loaded before the data so that the XML values are read with the
            ' declared column types.
            import_asset_dataset.ReadXmlSchema(BuildTempPath("Export_Asset.pdd"))
            import_asset_dataset.ReadXml(BuildTempPath("Export_Asset.pdx"))

            SetUpdateAuditInfo(_ui.activeselection.site.site_code, imported_measlocid_updated_ts, import_asset_dataset)

            ' All identity and type values come from the first asset row. A null asset_id leaves
            ' source_org_id at 0.
            With import_asset_dataset.Tables("asset").Rows(0)
                source_org_site = .Item("asset_org_site")
                If Not .Item("asset_id") Is DBNull.Value Then
                    source_org_id = .Item("asset_id")
                End If
                source_db_site = .Item("as_db_site")
                source_db_id = .Item("as_db_id")
                source_type_code = .Item("as_type_code")
                source_active_session = .Item("lc_active_session_id")
                source_tag = .Item("user_tag_ident")
            End With

            ' Older packages may lack a UUID column, and source_uuid then stays empty, which
            ' selects the asset-ID lookup below.
            If import_asset_dataset.Tables("asset").Columns.Contains("UUID") Then
                source_uuid = import_asset_dataset.Tables("asset").Rows(0).Item("UUID").ToString
            End If

            ' The import must be of the same asset type (site, id and code) as the asset selected
            ' in the UI.
            If source_db_site = _ui.activeSelection.asset.as_db_site And
                source_db_id = _ui.activeSelection.asset.as_db_id And
                  source_type_code = _ui.activeSelection.asset.as_type_code Then

                import_logging.add("Asset Import type matches Import merge type")

            Else

                Dim asset_type_list As DataSet
                Dim asset_type_filtered_list() As DataRow
                Dim import_asset_type_name As String

                asset_type_list = New DataSet
                asset_type_list = _pdo.getBelmeMexAssetTypesList 'get the list of asset types

                ' Only a name for the warning is looked up here. If no type row matches, indexing
                ' the empty array throws and the catch reports an unexpected problem.
                asset_type_filtered_list = asset_type_list.Tables(0).Select("(as_db_site = '" & source_db_site & "') AND (as_db_id = " & source_db_id & ") AND (as_type_code = '" & source_type_code & "')")
                import_asset_type_name = asset_type_filtered_list(0).Item("name")

                import_logging.add("Asset Import type DOES NOT match Import merge type")
                import_logging.createLog(_assemblyLocation)

                Dim asset_type_mismatch_msg As String
                Dim test_type_mismatch_title As String
                asset_type_mismatch_msg = MultiLang.TranslateFormat("Cannot import {0} data into {1}", import_asset_type_name, _ui.activeSelection.asset.belmemex_as_type_name)
                test_type_mismatch_title = MultiLang.Translate("Asset Type Mismatch")
                MessageBox.Show(asset_type_mismatch_msg, test_type_mismatch_title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                FilesControl.ClearFolder(TempDir())
                progress_bar_container.Hide()
                Return False
            End If

            ' The value -1 means not found. asset_search_return is passed as the last argument of
            ' getAssetsList and stays -1 unless that call changes it.
            Dim asset_search_return As Short = -1

            If source_uuid <> "" Then
                _pdo.getAssetsList("", source_uuid, True, asset_search_return)
            Else
                asset_search_return = _pdo.getAssetCountUsingAssetID(source_org_site, source_org_id, source_uuid)
                If asset_search_return = 0 Then
                    ' When the asset exists nowhere locally, it receives a fresh GUID, which
                    ' becomes the id of the temporary asset.
                    source_uuid = getNewGuidAsString()
                End If
            End If

            If asset_search_return > 0 Then
                ' An existing asset is acceptable only if it is the merge target itself. In that
                ' case tests are imported directly into it, with no temporary asset.
                If to_asset_org_site = source_org_site And to_asset_uuid = source_uuid Then
                    override_last_data_tstmp = True
                Else
                    MessageBox.Show(MultiLang.TranslateFormat("Importing data already exists in an existing asset - {0}.{1}Test data cannot be merged.", source_tag, System.Environment.NewLine), MultiLang.Translate("Single Asset Import"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    FilesControl.ClearFolder(TempDir())
                    progress_bar_container.Hide()
                    Return False
                End If

            End If

            Dim test_files As Integer = 1
            ' The loop counts upward from 1 and stops at the first missing file. With
            ' Export_Test_1 to _3 present, test_files ends at 4, one more than the number of
            ' files.
            Do While File.Exists(BuildTempPath("Export_Test_" & test_files & ".pdx"))
                test_files += 1
            Loop

            If override_last_data_tstmp Then
                progress_bar_container.ProgressBar.Maximum = test_files + 2
            Else
                ' The progress range is sized per path. With test_files 4, the direct path has a
                ' maximum of 6 and the temporary-asset path has 26.
                progress_bar_container.ProgressBar.Maximum = test_files * 2 + 18
            End If

            Dim asset_loc_update_ref As DataSet = getTestLocUpdateRef(import_logging)

            If override_last_data_tstmp Then
                Dim testMeasLoc As DataSet = _pdo.getAssetMeasLocation(to_asset_uuid)
                ' The target's measurement locations are renamed to meas_location and copied, so
                ' ImportTest receives them in the same table that ImportAsset would otherwise
                ' fill.
                testMeasLoc.Tables(0).TableName = "meas_location"
                import_eus_datatable = testMeasLoc.Tables(0).Copy

                ImportTest(to_asset_org_site, to_asset_uuid, imported_measlocid_updated_ts, test_files, import_eus_datatable, progress_bar_container, import_logging, asset_loc_update_ref)


            Else
                temp_asset_created = True
                ' The order matters: the asset and its measurement locations come first, then
                ' alarms and tests under source_uuid, and finally MergeTest moves the tests into
                ' the target asset.
                ImportAsset(source_uuid, import_eus_datatable, progress_bar_container, asset_loc_update_ref, True, Nothing)
                ImportAlarmReg(source_org_site, source_uuid, imported_measlocid_updated_ts, import_eus_datatable, progress_bar_container, Nothing)
                ImportTest(source_org_site, source_uuid, imported_measlocid_updated_ts, test_files, import_eus_datatable, progress_bar_container, import_logging, asset_loc_update_ref)
                MergeTest(source_org_site, source_uuid, to_asset_org_site, to_asset_uuid, imported_measlocid_updated_ts, progress_bar_container)
            End If

            ' The temporary asset exists only to carry the data into MergeTest, so it is removed
            ' once the merge is done.
            If Not override_last_data_tstmp Then
                'remove the temp asset that was created to merge the data into
                Dim remove_asset_ret As Boolean = _pdo.removeAsset(source_org_site, source_uuid)
            End If

            progress_bar_container.ProgressBar.Value = progress_bar_container.ProgressBar.Maximum
            progress_bar_container.lblMessage.Text = MultiLang.Translate("Complete!")

            System.Windows.Forms.Application.DoEvents()

            pause(1000)
            progress_bar_container.Hide()

            If Not import_logging Is Nothing Then
                import_logging.add("Import and Merge completed successfully")
                import_logging.completed = True
            End If

            Dim test_merge_message As String
            Dim test_merge_title As String
            test_merge_message = MultiLang.Translate("Complete")
            test_merge_title = MultiLang.Translate("Single Asset Import")


            MessageBox.Show(test_merge_message, test_merge_title, MessageBoxButtons.OK, MessageBoxIcon.Information)

            Return True

        Catch ex As Exception
            ' On failure, a temporary asset is removed only if it was started and both its site
            ' and UUID are known.
            import_logging.add("Import and Merge Error", clsLogging.logType.EXCEPTION, ex)

            'cleanup the bogus asset if an error occurs
            If Not override_last_data_tstmp And temp_asset_created And source_org_site <> "" And source_uuid <> "" Then
                _pdo.removeAsset(source_org_site, source_uuid)
            End If

            Dim error_message As String
            Dim error_title As String
            error_message = MultiLang.Translate("Unexpected problems. Please try again.")
            error_title = MultiLang.Translate("Single Asset Import")
            MessageBox.Show(error_message, error_title, MessageBoxButtons.OK, MessageBoxIcon.Warning)

            progress_bar_container.Hide()
            Return False
        Finally
            ' The log is written on success, on failure and on each early return.
            import_logging.createLog(_assemblyLocation)
        End Try

    End Function

	Private Function getTestLocUpdateRef(ByRef import_logging As clsLogging) As DataSet
		'get the update reference data for the event, test, test location and event test location tables upon merge
		If Not import_logging Is Nothing Then
			import_logging.add("Import PDP DB Version - " & _importPDPDBVersion)
		End If

		' With no recorded version, or a major version below 1021 (for example "1020.3" gives
		' 1020), the reference list is fetched. Newer packages get Nothing, and that Nothing is
		' passed on to ImportAsset and ImportTest.
		If _importPDPDBVersion = "" Then
			Return _pdo.getTestLocUpdateRefList(, , "0", "0", True)
		ElseIf CInt(_importPDPDBVersion.Split("."c)(0)) < 1021 Then 'import has a version that doesn't have the columns
			Return _pdo.getTestLocUpdateRefList(, , "0", "0", True)
		Else
			Return Nothing
		End If

	End Function

#End Region


End Class
