' Builds up an asset template DataSet for an imported asset and attaches it to a segment.
' areRequiredFieldsFilled loads the template for the asset's type code into the caller's ByRef
' DataSet and checks the imported attribute values against it. The FillOut and
' setDefaultAAFromGlobal methods then add rows for test-setup numeric data, probes, test locations
' and the asset AA entry, reading source data through _pdo. FillOutAssetOnSegment stamps the
' segment site onto rows the other methods added, so it must run after them for those rows to get
' the site. Each step sets lc_IsPending to 1 in Duplicate app mode and to 0 otherwise.
Imports System.data.OleDb
Partial Public Class clsImportExport


    Public Function CheckIsTestDataExist(ByVal asset_org_site As String, ByVal asset_uuid As String, ByVal gmt_test_event As String, ByVal test_type_id As Integer) As Boolean
        'checks for test data that exists in the system for this asset, test type and gmt test event
        Dim test_data_filter As String = "-1"
        ' The same GMT event time is passed as both range bounds, so the lookup covers only that
        ' one event time for this asset and test type.
        _pdo.getTestEventsByAssetList(asset_org_site, asset_uuid,,,, test_type_id, gmt_test_event, gmt_test_event, True, test_data_filter)

        'There should only be one since we are looking for a specific type of test event
        If test_data_filter.ToString > 0 Then
            Return True
        Else
            Return False
        End If

    End Function

#Region "Fill Out Asset"
    ''' <summary>
    ''' Loads the template for the asset's type code into asset_template_dataset, and the caller
    ''' keeps it even when the result is False. Returns True only if each required numeric attribute
    ''' has a value that is numeric and inside its inclusive min–max range, and each required
    ''' character attribute has a non-null value. The first failing attribute stops the check, and
    ''' any exception gives False.
    ''' </summary>
    Private Function areRequiredFieldsFilled(import_xml_dataset As DataSet, ByRef asset_template_dataset As DataSet) As Boolean
        Dim requiredFieldsFilled As Boolean = True
        Try

            Dim numeric_values As DataRow()
            Dim requiredNumAtts As DataRow()
            ' Only the first asset row's type code is used to pick the template.
            Dim as_type_code As String = import_xml_dataset.Tables("asset").Rows(0).Item("as_type_code")
            asset_template_dataset = _pdo.getAssetTemplateByAsType(as_type_code)
            requiredNumAtts = asset_template_dataset.Tables("asset_num_tmp").Select("required='1'")

            'loop through the numeric values for each required column
            Dim ptr As Integer
            Dim data_value As Double
            Dim data_max_value As Double
            Dim data_min_value As Double
            For ptr = 0 To requiredNumAtts.Length - 1
                ' If several imported rows share a type code, only the first one is checked.
                numeric_values = import_xml_dataset.Tables("asset_num_data").Select("an_type_code='" & requiredNumAtts(ptr).Item("an_type_code") & "'")
                If numeric_values.Length = 0 Then
                    requiredFieldsFilled = False
                    Exit For
                End If

                If numeric_values(0).Item("data_value") Is System.DBNull.Value Then
                    requiredFieldsFilled = False
					Exit For
                Else
                    With numeric_values(0)
                        If Double.TryParse(.Item("data_value"), data_value) Then
                            ' A bound that fails to parse becomes 0. For example, with min "0" and
                            ' max "100", a value of 150 fails, and with a blank max any positive
                            ' value fails.
                            Double.TryParse(requiredNumAtts(ptr).Item("min_value"), data_min_value)
                            Double.TryParse(requiredNumAtts(ptr).Item("max_value"), data_max_value)
                            If Not (data_value >= data_min_value And data_value <= data_max_value) Then
                                requiredFieldsFilled = False
								Exit For
                            End If
                        Else
                            requiredFieldsFilled = False
							Exit For
                        End If
					End With
                End If
            Next

			' Character attributes are checked only when every numeric attribute passed.
			If requiredFieldsFilled Then
                ' requiredNumAtts is reused here to hold the required character template rows.
                ' These rows are checked only for presence and non-null, with no range test.
                requiredNumAtts = asset_template_dataset.Tables("asset_chr_tmp").Select("required='1'")
				Dim requiredCharAtts As DataRow()

                For ptr = 0 To requiredNumAtts.Length - 1
                    requiredCharAtts = import_xml_dataset.Tables("asset_chr_data").Select("ac_type_code='" & requiredNumAtts(ptr).Item("ac_type_code") & "'")
                    If requiredCharAtts.Length = 0 Then
                        requiredFieldsFilled = False
                        Exit For
                    End If

                    If requiredCharAtts(0).Item("data_value") Is System.DBNull.Value Then
                        requiredFieldsFilled = False
                        Exit For
                    End If

                Next
            End If

        Catch ex As Exception
            ' Any error, such as a missing table or column, counts as required fields not filled.
            requiredFieldsFilled = False
        End Try
        Return requiredFieldsFilled
    End Function

	''' <summary>
	''' Copies each global test-setup numeric row for the given asset type into the template's
	''' ts_num_data table. Only ts_id and data_value are carried over. The record status is set to 1
	''' and the pending flag follows the app mode.
	''' </summary>
	Private Sub FillOutTSNumData(ByVal belmemex_as_type_id As String, ByRef asset_template_dataset As DataSet)

        Dim belmemex_global_dataset As DataSet = _pdo.getTestSetupBelmeMexGlobal(belmemex_as_type_id)
        Dim belmemex_global_datarow As DataRow

        For Each belmemex_global_datarow In belmemex_global_dataset.Tables("q_belmemex_ts_data_by_belmemex_global").Rows
            Dim newRow As DataRow
            newRow = asset_template_dataset.Tables("q_belmemex_ts_num_data_by_asset").NewRow
            newRow.Item("ts_id") = belmemex_global_datarow.Item("ts_id")
            newRow.Item("data_value") = belmemex_global_datarow.Item("data_value")
            newRow.Item("rstat_type_code") = 1
            If _ui.activeSelection.appMode = Global.belmemex.util.AppMode.Duplicate Then
                newRow.Item("lc_IsPending") = 1
            Else
                newRow.Item("lc_IsPending") = 0
            End If
            asset_template_dataset.Tables("q_belmemex_ts_num_data_by_asset").Rows.Add(newRow)
        Next

    End Sub
    ''' <summary>
    ''' Both helpers read the same tech summary for the asset type, so probes and test locations
    ''' come from one query.
    ''' </summary>
    Private Sub FillOutProbesAndTestLocations(as_db_site As String, as_db_id As String, as_type_code As String, ByRef asset_template_dataset As DataSet)
        Dim tech_summary_dataset As DataSet
        tech_summary_dataset = _pdo.getBelmeMexTechSummaryByAssetTypeList(as_db_site, as_db_id, as_type_code, True)
        'probe for each technology
        'test locations for each probe
        FillOutTSProbes(asset_template_dataset, tech_summary_dataset)
        FillOutTestLocations(asset_template_dataset, tech_summary_dataset)
    End Sub

    ''' <summary>
    ''' Errors are swallowed, so rows added before a failure stay in the template and the rest are
    ''' skipped.
    ''' </summary>
    Private Sub FillOutTSProbes(ByRef asset_template_dataset As DataSet, tech_summary_dataset As DataSet)
        Try
            ' Only summary rows of tech class 2 produce probe rows, while FillOutTestLocations
            ' uses every row.
            Dim rows() As DataRow = tech_summary_dataset.Tables("q_belmemex_tech_summary_by_asset_type").Select("belmemex_tech_class_id = '2'")
            For Each row As DataRow In rows
                Dim newRow As DataRow
                newRow = asset_template_dataset.Tables("q_belmemex_ts_probe").NewRow
                ' The placeholder 0 is overwritten with -1 in FillOutAssetOnSegment.
                newRow.Item("probe_id") = 0
                newRow.Item("test_type_id") = row.Item("test_type_id")
                newRow.Item("belmemex_as_sect_id") = row.Item("belmemex_as_sect_id")
                newRow.Item("belmemex_tech_class_id") = row.Item("belmemex_tech_class_id")
                newRow.Item("rstat_type_code") = 1
                If _ui.activeSelection.appMode = Global.belmemex.util.AppMode.Duplicate Then
                    newRow.Item("lc_IsPending") = 1
                Else
                    newRow.Item("lc_IsPending") = 0
                End If

                asset_template_dataset.Tables("q_belmemex_ts_probe").Rows.Add(newRow)
            Next
        Catch ex As Exception
            'do nothing
        End Try
    End Sub

    ''' <summary>
    ''' Adds one test-location row for each tech summary row, of any tech class. Errors are
    ''' swallowed the same way as in FillOutTSProbes.
    ''' </summary>
    Private Sub FillOutTestLocations(ByRef asset_template_dataset As DataSet, tech_summary_dataset As DataSet)
        Try
            Dim row As DataRow
            For Each row In tech_summary_dataset.Tables("q_belmemex_tech_summary_by_asset_type").Rows
                Dim newRow As DataRow
                newRow = asset_template_dataset.Tables("q_belmemex_ts_test_locations_by_asset_id").NewRow
                newRow.Item("test_type_id") = row.Item("test_type_id")
                newRow.Item("belmemex_as_sect_id") = row.Item("belmemex_as_sect_id")
                newRow.Item("belmemex_tech_class_id") = row.Item("belmemex_tech_class_id")
                newRow.Item("test_loc_item_id") = 62 'Asset Test Locations HP Scr/Rot
                If _ui.activeSelection.appMode = Global.belmemex.util.AppMode.Duplicate Then
                    newRow.Item("lc_IsPending") = 1
                Else
                    newRow.Item("lc_IsPending") = 0
                End If
                asset_template_dataset.Tables("q_belmemex_ts_test_locations_by_asset_id").Rows.Add(newRow)
            Next
        Catch ex As Exception
            'do nothing
        End Try
    End Sub
#Region "Test Data Insert"
    ''copying from global to asset
    Private Sub setDefaultAAFromGlobal(ByRef asset_template_dataset As DataSet, ByRef global_aa_dataset As DataSet, ByRef aa_row As DataRow, segment_site As String)
        ' Builds a new asset AA row whose data_value is a serialized DataSet of measurement
        ' locations. The row is seeded from global AA values and returned through aa_row. The row
        ' is created with NewRow but not added to q_belmemex_aa_asset_tmp here.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim new_aa_base_mlocs_dataset As DataSet = New DataSet("Asset_AA_Mlocs")
        Dim global_base_mlocs_datarow As DataRow
        Dim new_asset_aa_mlocs_datarow As DataRow

        Dim global_base_mlocs_datarows As DataRow()
        Dim obj(1) As Object
        Dim new_asset_aa_dataset As Global.belmemex.util.methodInterfaceObjects.mceEmaxInterfaceObject
        Dim result As Global.belmemex.util.methodInterfaceObjects.mceEmaxInterfaceObject
        Dim result_obj As Object
        ' FillOutAssetOnSegment later reads row 0 of q_belmemex_aa_asset_tmp, so the caller must
        ' add aa_row to that table before calling it.
        new_asset_aa_mlocs_datarow = asset_template_dataset.Tables("q_belmemex_aa_asset_tmp").NewRow

        new_asset_aa_mlocs_datarow.Item("rstat_type_code") = 1
        new_asset_aa_mlocs_datarow.Item("asset_org_site") = segment_site
        If _ui.activeSelection.appMode = Global.belmemex.util.AppMode.Duplicate Then
            new_asset_aa_mlocs_datarow.Item("lc_ispending") = 1
        Else
            new_asset_aa_mlocs_datarow.Item("lc_ispending") = 0
        End If
        'setup the table
		new_aa_base_mlocs_dataset.Tables.Add("Asset_AA_Mlocs")
		' Columns are added without a type, so they are string columns and every value is stored
		' as text.
		new_aa_base_mlocs_dataset.Tables(0).Columns.Add("belmemex_mloc_id")
		new_aa_base_mlocs_dataset.Tables(0).Columns.Add("calc_type_id")
        new_aa_base_mlocs_dataset.Tables(0).Columns.Add("severity_rank_id")
        new_aa_base_mlocs_dataset.Tables(0).Columns.Add("belmemex_as_sect_id")
		new_aa_base_mlocs_dataset.Tables(0).Columns.Add("value")
		new_aa_base_mlocs_dataset.Tables(0).Columns.Add("rstat_type_code")

        'use the emax wrapper
        'pulling all base mloc names so that user doesn't have to fill them all in always
        Dim mcemax_fn = _ui.getComponentRef("2") 'mceemax wrapper
        ' If component "2" is not available, the global AA DataSet is used exactly as the caller
        ' passed it.
        If Not mcemax_fn Is Nothing Then
            Dim global_tmp_dataset As DataSet = New DataSet
            ' The wrapper gets a copy of the global data, and the original's tables are cleared.
            ' Because the parameter is ByRef, the caller's variable is then replaced by the
            ' wrapper's returned DataSet.
            global_tmp_dataset = global_aa_dataset.Copy
            global_aa_dataset.Tables.Clear()
            new_asset_aa_dataset = New Global.belmemex.util.methodInterfaceObjects.mceEmaxInterfaceObject
            new_asset_aa_dataset.asset_dataset = asset_template_dataset
            new_asset_aa_dataset.global_aa_dataSet = global_tmp_dataset

            result_obj = mcemax_fn.methodinterface("setassetaa", new_asset_aa_dataset)
            result = result_obj
            global_aa_dataset = result.global_aa_dataSet
        End If
        ' Only global rows that already carry a value seed the new table. AddRows spreads each
        ' such value to the related locations that have no value.
        global_base_mlocs_datarows = global_aa_dataset.Tables("q_belmemex_aa_mlocs_by_belmemex_global").Select("(value Is Not Null)")

        ' Rows are processed in Select order, so the first valued row for a group sets the value
        ' for all locations in that group.
        For Each global_base_mlocs_datarow In global_base_mlocs_datarows

            'careful with losing db cross cell references
            Call AddRows(global_base_mlocs_datarow.Item("belmemex_mloc_base_type_id"), global_base_mlocs_datarow.Item("belmemex_as_sect_id"), global_base_mlocs_datarow.Item("calc_type"), global_base_mlocs_datarow.Item("value"), global_aa_dataset, new_aa_base_mlocs_dataset)
        Next
        'add base
        new_asset_aa_mlocs_datarow.Item("data_value") = Global.belmemex.util.General.DataSetToByteArray(new_aa_base_mlocs_dataset)
        ' The row is handed back only through the ByRef aa_row.
        aa_row = new_asset_aa_mlocs_datarow
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.AppStarting
    End Sub

	''' <summary>
	''' Adds every global measurement location that matches the given base type, section and calc
	''' type, giving each one new_val, unless a row with that mloc id, section and calc type already
	''' exists. Example: three global mlocs share base type 5, section 2 and calc type A, and one
	''' has the value "3.0". All three are added with "3.0", and a later valued row in the same
	''' group adds nothing.
	''' </summary>
	Private Sub AddRows(belmemex_mloc_base_type_id As String, belmemex_as_sect_id As String, calc_type As String, new_val As String, ByVal global_dataset As DataSet, ByRef new_asset_aa_dataset As DataSet)
        'add each measurement location of the base type that is not yet in the new dataset
        Dim global_blank_mlocs_datarows As DataRow() = global_dataset.Tables("q_belmemex_aa_mlocs_by_belmemex_global").Select("belmemex_mloc_base_type_id = '" + belmemex_mloc_base_type_id + "' and belmemex_as_sect_id = '" + belmemex_as_sect_id + "' and calc_type ='" + calc_type + "'")
        Dim new_aa_mlocs_datarow As DataRow
        Dim global_blank_datarow As DataRow

        For Each global_blank_datarow In global_blank_mlocs_datarows
            Dim new_asset_base_mlocs_rows() As DataRow
            new_asset_base_mlocs_rows = new_asset_aa_dataset.Tables(0).Select("belmemex_mloc_id = '" & global_blank_datarow.Item("belmemex_mloc_id") & "' and belmemex_as_sect_id = '" & belmemex_as_sect_id & "' and calc_type_id ='" & calc_type & "'")
            ' This check keeps each mloc, section and calc-type combination to one row, so the
            ' first value applied wins.
            If new_asset_base_mlocs_rows.Length <= 0 Then
				new_aa_mlocs_datarow = new_asset_aa_dataset.Tables(0).NewRow
				new_aa_mlocs_datarow.Item("belmemex_mloc_id") = global_blank_datarow.Item("belmemex_mloc_id")
                new_aa_mlocs_datarow.Item("calc_type_id") = global_blank_datarow.Item("calc_type")
                new_aa_mlocs_datarow.Item("severity_rank_id") = global_blank_datarow.Item("severity_rank")
				new_aa_mlocs_datarow.Item("belmemex_as_sect_id") = belmemex_as_sect_id
                new_aa_mlocs_datarow.Item("value") = new_val
				new_aa_mlocs_datarow.Item("rstat_type_code") = global_blank_datarow.Item("rstat_type_code")
				new_asset_aa_dataset.Tables(0).Rows.Add(new_aa_mlocs_datarow)
            End If

        Next
    End Sub


    ''' <summary>
    ''' Creates the single asset_on_segment row that installs the asset on the segment. It then
    ''' writes the segment site into the asset and child template tables. Row 0 of both the asset
    ''' table and q_belmemex_aa_asset_tmp must exist, because nothing here catches the error if they
    ''' are missing.
    ''' </summary>
    Private Sub FillOutAssetOnSegment(ByRef asset_template_dataset As DataSet, segment_site As String, segment_uuid As String)
		' The install time is the current time converted to UTC.
		Dim gmt_installed As String = Global.belmemex.util.General.convertTestDateTime(Now.ToUniversalTime, 0)

		Dim asset_on_segment_dataset As DataSet = _pdo.getAssetsOnSegmentList(segment_site, segment_uuid)

		Dim numberAssetsOnSegment As Integer = asset_on_segment_dataset.Tables(0).Rows.Count
		Dim ordering_seq As Integer
		If numberAssetsOnSegment < 1 Then
			ordering_seq = 1
		Else
			' The new asset goes after the last listed asset. For example, if the last row has
			' ordering_seq 7, the new value is 8, and with no assets on the segment it is 1.
			ordering_seq = asset_on_segment_dataset.Tables(0).Rows(numberAssetsOnSegment - 1).Item("ordering_seq") + 1
        End If
        Dim asset_on_segment_row As DataRow
        Dim asset_row As DataRow
        Dim ispending As Integer
		If _ui.activeSelection.appMode = Global.belmemex.util.AppMode.Duplicate Then
			ispending = 1
		Else
			ispending = 0
		End If
        ' Clearing first ensures the template holds exactly one install row, even if this method
        ' runs again.
        asset_template_dataset.Tables("asset_on_segment").Rows.Clear()
        asset_on_segment_row = asset_template_dataset.Tables("asset_on_segment").NewRow
		asset_on_segment_row.Item("asset_org_site") = segment_site
		asset_on_segment_row.Item("segment_site") = segment_site
		asset_on_segment_row.Item("segment_uuid") = segment_uuid
		asset_on_segment_row.Item("installed_by_agent_site") = _ui.activeselection.agent.agent_org_site
        asset_on_segment_row.Item("installed_by_agent_uuid") = _ui.activeselection.agent.agent_uuid
        asset_on_segment_row.Item("gmt_installed") = gmt_installed
        asset_on_segment_row.Item("lc_ordering_seq") = ordering_seq
        asset_on_segment_row.Item("lc_status") = 1
        asset_on_segment_row.Item("lc_install_status_id") = 1 'pending (Active)
        asset_on_segment_row.Item("rstat_type_code") = 1
		asset_on_segment_row.Item("lc_ispending") = ispending

		asset_template_dataset.Tables("asset_on_segment").Rows.Add(asset_on_segment_row)

        'asset
		asset_row = asset_template_dataset.Tables("asset").Rows(0)
		' asset_row is reused below as the loop variable for each child table.
		asset_row.Item("asset_org_site") = segment_site
		' Only the character and numeric template rows get the pending flag here. The test-setup,
		' location and probe rows already received it when they were created.
		For Each asset_row In asset_template_dataset.Tables("asset_chr_tmp").Rows
			asset_row.Item("asset_org_site") = segment_site
			asset_row.Item("lc_IsPending") = ispending
		Next
		For Each asset_row In asset_template_dataset.Tables("asset_num_tmp").Rows
			asset_row.Item("asset_org_site") = segment_site
			asset_row.Item("lc_IsPending") = ispending
		Next

		For Each asset_row In asset_template_dataset.Tables("q_belmemex_ts_num_data_by_asset").Rows
			asset_row.Item("asset_org_site") = segment_site
		Next
		For Each asset_row In asset_template_dataset.Tables("q_belmemex_ts_test_locations_by_asset_id").Rows
			asset_row.Item("asset_org_site") = segment_site
		Next

		For Each asset_row In asset_template_dataset.Tables("q_belmemex_ts_probe").Rows
			asset_row.Item("asset_org_site") = segment_site
			asset_row.Item("probe_id") = -1   'its -1 for all the children and location of this is pending.
		Next
        'belmemex_aa_asset
        asset_row = asset_template_dataset.Tables("q_belmemex_aa_asset_tmp").Rows(0)
        ' This needs the row returned by setDefaultAAFromGlobal to have been added to this table
        ' first.
        asset_row.Item("asset_org_site") = segment_site

	End Sub
#End Region
#End Region
End Class
