' Builds a new asset's data from an existing one. initAssetCopy loads the source asset through the
' late-bound data object given to setpdoRef, then caches the source's type, database keys, tag and
' name along with the target segment's name and type code. The Fill and init helpers append rows
' to the shared template dataset _dsAssetTemplate, marking each row pending when the UI's active
' selection is in app mode 2. FillOutAssetOnSegment then stamps the segment site onto those rows
' and adds the single asset-on-segment row. SetDefaultAAFromGlobal and AddRows turn non-null
' global AA values into a serialized per-asset table, and mergeAssets passes a source/target pair
' to the DataSync component. setpdoRef and setUI have to run first, since most methods dereference
' _pdo or _ui.
Imports System.Math
Imports belmemex.util
Imports System.Data
Imports belmemex.util.methodInterfaceObjects
Partial Public Class clsUtil
    ''' <summary>
    ''' Late-bound data access object; every read below (asset, segment, site list, global test
    ''' setup, assets on segment) goes through it.
    ''' </summary>
    Private _pdo As Object
    ''' <summary>
    ''' Late-bound UI host; it supplies components by name and activeSelection, whose appMode of 2
    ''' makes new rows pending and whose agent fills the install fields.
    ''' </summary>
    Private _ui As Object
    Private _msgCenter As Object
    ''' <summary>
    ''' Compared as a number in SetSegmentTypeCodeAndName, where zero means the copy targets a site
    ''' rather than a segment.
    ''' </summary>
    Private _segmentUUID As String
    Private _segmentSite As String
    Private _asTypeCode As String
    Private _BelmeMexAsTypeID As String
    Private _asDBSite As String
    Private _asDBId As String
    Private _asTypeName As String
    ''' <summary>
    ''' Stays Nothing unless the source asset's tag is non-null, and AddStaticData writes the column
    ''' only when it is set.
    ''' </summary>
    Private _userAsTag As String = Nothing
    ''' <summary>
    ''' Source asset as returned by getAssetDataSet; the first row of its asset table is the single
    ''' source record read throughout.
    ''' </summary>
    Private _dsCopyAsset As DataSet
    ''' <summary>
    ''' Shell for the new asset; the Fill and init methods add rows to its tables and expect those
    ''' tables to exist already.
    ''' </summary>
    Private _dsAssetTemplate As DataSet
    Private _dsDataDef As DataSet
    ''' <summary>
    ''' SetDefaultAAFromGlobal empties this dataset's tables and then replaces it with the dataset
    ''' returned by the AA component.
    ''' </summary>
    Private _dsGlobalAA As DataSet
    ''' <summary>
    ''' Keeps its default of 0 when the target is a site rather than a segment.
    ''' </summary>
    Private _segmentTypeCode As Integer
    Private _segmentName As String
    ''' <summary>
    ''' Detached AA row built by SetDefaultAAFromGlobal, holding the serialized per-asset AA table
    ''' in data_value.
    ''' </summary>
    Private _assetAARow As DataRow
    Private _copiedAssetName As String
    Private _copyAssetUUID As String

    Public Sub setpdoRef(ByRef pdo_ref As Object)
        _pdo = pdo_ref
    End Sub
    Public Sub setUI(ui_ref As Object)
        _ui = ui_ref
    End Sub
    ''' <summary>
    ''' Caches everything later steps read from the source asset and the target segment. The segment
    ''' lookup runs before the asset fetch, so a failed lookup stops the copy before any asset field
    ''' is set.
    ''' </summary>
    Public Sub initAssetCopy(source_asset_type_code As String, source_segment_uuid As String, source_segment_site As String,
                             source_db_id As String, source_db_site As String,
                             source_org_site As String, source_asset_UUID As String, Optional ByVal new_asset_name As String = "")
        Dim asset_type_info As DataSet = Nothing
        Try
            _msgCenter = _ui.getComponentRef("Messaging")
            _segmentUUID = source_segment_uuid
            _segmentSite = source_segment_site 'for adding as_on_seg row
            SetSegmentTypeCodeAndName(_segmentSite, _segmentUUID) 'set local variables for segmentname and segmenttypecode
            ' Only the first row of the asset table is read below, so an empty result throws and
            ' is handled by the catch.
            _dsCopyAsset = _pdo.getAssetDataSet(source_asset_UUID, source_db_site, source_db_id, source_asset_type_code, , , asset_type_info)

            _asTypeCode = _dsCopyAsset.Tables("asset").Rows(0)("as_type_code")
            _BelmeMexAsTypeID = _dsCopyAsset.Tables("asset").Rows(0)("belmemex_as_type_id")
            _asDBSite = _dsCopyAsset.Tables("asset").Rows(0)("as_db_site")
            _asDBId = _dsCopyAsset.Tables("asset").Rows(0)("as_db_id")
            _asTypeName = _dsCopyAsset.Tables("asset").Rows(0)("belmemex_as_type_name")

            ' A null tag leaves _userAsTag as Nothing, so that no tag column is written on the
            ' copy.
            If _dsCopyAsset.Tables("asset").Rows(0)("lc_user_as_tag") IsNot DBNull.Value Then
                _userAsTag = _dsCopyAsset.Tables("asset").Rows(0)("lc_user_as_tag").ToString
            End If

            ' Lets the UI process pending messages between the server fetch and the tab
            ' initialization.
            Application.DoEvents()
            initNPtabs() 'initialize ts and aa data for this ntypeid pulled from server
            ' An empty new_asset_name, which is the default, keeps the source asset's
            ' user_tag_ident as the copy's name.
            If new_asset_name = "" Then
                _copiedAssetName = _dsCopyAsset.Tables("asset").Rows(0)("user_tag_ident")
            Else
                _copiedAssetName = new_asset_name
            End If

        Catch ex As Exception
            ' Any failure, including one in the segment lookup or a missing column, is reported
            ' only by this message and is not rethrown. Fields assigned before the failure keep
            ' their new values.
            MessageBox.Show(MultiLang.Translate("Unable to copy asset"), MultiLang.Translate("Copy Asset"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Appends one numeric test-setup row to the template for each global setup row returned for
    ''' _BelmeMexAsTypeID, so initAssetCopy has to run first. Rows are appended and never merged, so
    ''' a second call duplicates them.
    ''' </summary>
    Private Sub FillOutTSNumData()
        Dim temp_data_set As DataSet

        temp_data_set = _pdo.getTestSetupBelmeMexGlobal(_BelmeMexAsTypeID)
        For Each temp_row As DataRow In temp_data_set.Tables("q_belmemex_ts_data_by_belmemex_global").Rows
            Dim temp_ts_row = _dsAssetTemplate.Tables("q_belmemex_ts_num_data_by_asset").NewRow
            temp_ts_row.Item("ts_id") = temp_row.Item("ts_id")
            temp_ts_row.Item("data_value") = temp_row.Item("data_value")
            temp_ts_row.Item("rstat_type_code") = 1
            If _ui.activeSelection.appMode = 2 Then
                temp_ts_row.Item("lc_IsPending") = 1
            Else
                temp_ts_row.Item("lc_IsPending") = 0
            End If
            _dsAssetTemplate.Tables("q_belmemex_ts_num_data_by_asset").Rows.Add(temp_ts_row)
        Next

    End Sub
    Private Sub initializeStaticTabs()
        'Initializing static category tabs - no need to copy from the client asset template where the data may be different.
        Dim new_row As DataRow
        new_row = _dsAssetTemplate.Tables("asset").NewRow
        AddStaticData(new_row)
        _dsAssetTemplate.Tables("asset").Rows.Add(new_row)
        ' Select()(0) is the first row in the asset table; it is the row just added only when the
        ' table was empty beforehand.
        addManuControlsToStaticTabs("lc_manu_id", _dsAssetTemplate.Tables("asset").Select()(0)) 'manu select function for static fields
    End Sub
    ''' <summary>
    ''' The same cached type id goes into the AA, test-setup and test-location template columns, so
    ''' all three categories point at the source's BelmeMex type.
    ''' </summary>
    Private Sub AddStaticData(incoming_row As DataRow)
        'Pulling the static data from the local copy of the client
        incoming_row.Item("as_type_code") = _asTypeCode
        incoming_row.Item("as_db_site") = _asDBSite
        incoming_row.Item("as_db_id") = _asDBId
        incoming_row.Item("lc_aa_tmp_id") = _BelmeMexAsTypeID ' added to fix a problem in local asset.do_save to complete categories
        incoming_row.Item("lc_aa_local_as") = 1
        incoming_row.Item("lc_health_level_id") = 0  ' default to OK value
        incoming_row.Item("lc_ts_tmp_id") = _BelmeMexAsTypeID ' added. to fix a problem in local asset.do_save to complete categories
        incoming_row.Item("lc_ts_local_as") = 1
        incoming_row.Item("lc_test_loc_id") = _BelmeMexAsTypeID ' added. to fix a problem in local asset.do_save to complete categories
        'adding in Asset User Asset Tag for traveler
        If _userAsTag IsNot Nothing Then
            incoming_row.Item("lc_user_as_tag") = _userAsTag
        End If
        ' The same app-mode rule decides lc_ispending in every template row built in this class,
        ' except the asset-on-segment row.
        If _ui.activeSelection.appMode = 2 Then ' asset_mode
            incoming_row.Item("lc_ispending") = 1
        Else
            incoming_row.Item("lc_ispending") = 0
        End If
    End Sub
    ''' <summary>
    ''' Copies the named column unchanged from the source asset's first row, a DBNull included; here
    ''' it is called with lc_manu_id.
    ''' </summary>
    Private Sub addManuControlsToStaticTabs(asset_field_name As String, data_row As DataRow)
        'Assigns the manu to the active static tab
        data_row.Item(asset_field_name) = _dsCopyAsset.Tables("asset").Rows(0)(asset_field_name)
    End Sub
    ''' <summary>
    ''' Only technology summary rows of class 2 get a probe row, while FillOutTestLocations gives
    ''' every summary row a location. For example, three summary rows of which one is class 2
    ''' produce three location rows and one probe row.
    ''' </summary>
    Private Sub FillOutTSProbes(tech_summary_dataset As DataSet)
        Dim new_probe As DataRow
        Dim ts_data_rows As DataRow()

        ' The class id is compared against a quoted literal inside the Select filter string.
        ts_data_rows = tech_summary_dataset.Tables("q_belmemex_tech_summary_by_asset_type").Select("belmemex_tech_class_id = '2'")


        For Each temp_row As DataRow In ts_data_rows
            new_probe = _dsAssetTemplate.Tables("q_belmemex_ts_probe").NewRow
            ' Placeholder only: FillOutAssetOnSegment overwrites probe_id with -1 on every probe
            ' row.
            new_probe.Item("probe_id") = 0
            new_probe.Item("test_type_id") = temp_row.Item("test_type_id")
            new_probe.Item("belmemex_as_sect_id") = temp_row.Item("belmemex_as_sect_id")
            new_probe.Item("belmemex_tech_class_id") = temp_row.Item("belmemex_tech_class_id")
            new_probe.Item("rstat_type_code") = 1
            If _ui.activeSelection.appMode = 2 Then
                new_probe.Item("lc_IsPending") = 1
            Else
                new_probe.Item("lc_IsPending") = 0
            End If
            _dsAssetTemplate.Tables("q_belmemex_ts_probe").Rows.Add(new_probe)
        Next
    End Sub 'adding in probe data to the technology rows on the shell asset template
    Private Sub FillOutTestLocations(tech_summary_dataset As DataSet)
        Dim tech_classes As DataRow
        Dim new_test_location As DataRow

        For Each tech_classes In tech_summary_dataset.Tables("q_belmemex_tech_summary_by_asset_type").Rows
            new_test_location = _dsAssetTemplate.Tables("q_belmemex_ts_test_locations_by_asset_id").NewRow  'new ta_test_location dataitem row
            new_test_location.Item("test_type_id") = tech_classes.Item("test_type_id")
            new_test_location.Item("belmemex_as_sect_id") = tech_classes.Item("belmemex_as_sect_id")
            new_test_location.Item("belmemex_tech_class_id") = tech_classes.Item("belmemex_tech_class_id")
            ' Every test location gets the same fixed item id, whatever its test type or section.
            new_test_location.Item("test_loc_item_id") = 62
            new_test_location.Item("rstat_type_code") = 1
            If _ui.activeSelection.appMode = 2 Then
                new_test_location.Item("lc_IsPending") = 1
            Else
                new_test_location.Item("lc_IsPending") = 0
            End If
            _dsAssetTemplate.Tables("q_belmemex_ts_test_locations_by_asset_id").Rows.Add(new_test_location)
        Next
    End Sub
    Private Sub SetSegmentTypeCodeAndName(segment_site As String, segment_uuid As String)
        Dim segment_dataset As DataSet
        Dim segtypecode As Integer
        Dim segname As String

        ' The string is converted and compared as a number, so "0" selects the site branch. Any
        ' other numeric value loads the segment and takes its name and type code from its first
        ' row.
        If segment_uuid <> 0 Then
            segment_dataset = _pdo.getSegment(segment_uuid)
            segname = segment_dataset.Tables("segment").Rows(0)("name")
            segtypecode = segment_dataset.Tables("segment").Rows(0)("sg_type_code")
        Else
            segment_dataset = _pdo.getSitesList(segment_site)
            ' For a site-level target, the name comes from the first site row whose site_code
            ' matches, and segtypecode keeps 0. If no site matches, (0) throws, and
            ' initAssetCopy's catch reports it.
            segname = segment_dataset.Tables("site").Select("site_code ='" & segment_site & "'")(0)("user_tag_ident")
        End If
        _segmentTypeCode = segtypecode '62= big boys MR, 63=indiv eq
        _segmentName = segname
    End Sub 'for adding ntypes to the assetaa grid
    ''' <summary>
    ''' For one group, copies data_value from the source asset's numeric and character data into the
    ''' matching template rows, matching on db site, db id and type code. Each template row in the
    ''' group needs a source match, or (0) throws. The function always returns True.
    ''' </summary>
    Private Function setTabFieldDataOrder(group_id As Integer, asset_dataset As DataSet) As Boolean
        Dim asset_num_rows As DataRow()
        Dim as_num_data_rows As DataRow()
        For Each asset_num_row In asset_dataset.Tables("asset_num_tmp").Select("group_id='" & group_id & "'")
            as_num_data_rows = _dsCopyAsset.Tables("as_num_data").Select("an_db_site = '" & asset_num_row("an_db_site") & "' and an_db_id = '" & asset_num_row("an_db_id") & "' and an_type_code = '" & asset_num_row("an_type_code") & "'")
            asset_num_row("data_value") = as_num_data_rows(0)("data_value")
        Next
        ' Commits the copied values as the rows' original state, so they no longer show up as
        ' changes in the dataset's row state.
        asset_dataset.AcceptChanges()
        For Each asset_chr_row In asset_dataset.Tables("asset_chr_tmp").Select("group_id='" & group_id & "'")
            as_num_data_rows = _dsCopyAsset.Tables("as_chr_data").Select("ac_db_site = '" & asset_chr_row("ac_db_site") & "' and ac_db_id = '" & asset_chr_row("ac_db_id") & "' and ac_type_code = '" & asset_chr_row("ac_type_code") & "'")
            asset_chr_row("data_value") = as_num_data_rows(0)("data_value")
        Next
        asset_dataset.AcceptChanges()
        Return True
    End Function
    Private Sub SetDefaultAAFromGlobal(ByRef asset_template_dataset As DataSet)
        'We should test to see if the manufacturer template exists. If so, we will shell off ot it to get the global aa template and show the form. 
        Cursor.Current = Cursors.WaitCursor

        ' Working table of per-asset AA mloc values; Columns.Add with only a name makes every
        ' column a String.
        Dim new_dataset = New DataSet("Asset_AA_Mlocs")
        Dim mce_interface_object As mceEmaxInterfaceObject
        ' Built from the template table's schema but never added to that table; it is handed on
        ' only through _assetAARow.
        Dim temp_asset_copy_row As DataRow = _dsAssetTemplate.Tables("q_belmemex_aa_asset_tmp").NewRow

        temp_asset_copy_row.Item("rstat_type_code") = 1
        temp_asset_copy_row.Item("asset_org_site") = _segmentSite

        If _ui.activeSelection.appMode = 2 Then
            temp_asset_copy_row.Item("lc_ispending") = 1
        Else
            temp_asset_copy_row.Item("lc_ispending") = 0
        End If

        new_dataset.Tables.Add("Asset_AA_Mlocs")
        new_dataset.Tables(0).Columns.Add("belmemex_mloc_id")
        new_dataset.Tables(0).Columns.Add("calc_type_id")
        new_dataset.Tables(0).Columns.Add("severity_rank_id")
        new_dataset.Tables(0).Columns.Add("belmemex_as_sect_id")
        new_dataset.Tables(0).Columns.Add("value")
        new_dataset.Tables(0).Columns.Add("rstat_type_code")

        Dim aarows() As DataRow

        Dim oType As Object = _ui.getComponentRef("2")

        ' When the component is missing, the global dataset is used as it stands and is not
        ' cleared.
        If oType IsNot Nothing Then
            Dim exec As Object

            Dim global_dataset = New DataSet

            ' Must do a copy since we will remove the AA from the global data set below... 
            ' Which by the way means we can not use this global data set again, so if we ever need it and this method has not been 
            'called prior to accessing it, we need to rerequest it from the server. 
            global_dataset = _dsGlobalAA.Copy  ' Need to do a copy since we will clear out the global one afterwards. 
            _dsGlobalAA.Tables.Clear()

            mce_interface_object = New mceEmaxInterfaceObject
            mce_interface_object.asset_dataset = asset_template_dataset
            mce_interface_object.global_aa_dataSet = global_dataset

            ' The component receives the asset template and the copied global set. The interface
            ' object it returns carries the global_aa_dataSet that becomes _dsGlobalAA for the
            ' selection below.
            exec = oType.methodinterface("setassetaa", mce_interface_object)
            mce_interface_object = exec
            _dsGlobalAA = mce_interface_object.global_aa_dataSet
        End If

        ' Only global rows that carry a value produce entries. Each such row pulls in every mloc
        ' that shares its base type, section and calc type, through AddRows.
        aarows = _dsGlobalAA.Tables("q_belmemex_aa_mlocs_by_belmemex_global").Select("(value Is Not Null)")
        For Each row As DataRow In aarows
            AddRows(row.Item("belmemex_mloc_base_type_id"), row.Item("belmemex_as_sect_id"), row.Item("calc_type"), row.Item("value"), _dsGlobalAA, new_dataset)
        Next
        temp_asset_copy_row.Item("data_value") = General.DataSetToByteArray(new_dataset) 'need to convert to byte array to send to flat files in pdo
        _assetAARow = temp_asset_copy_row 'new aarow with correct first ts

        ' Sets the cursor to AppStarting instead of the wait cursor set at the start of the
        ' method.
        Cursor.Current = Cursors.AppStarting
    End Sub
    ''' <summary>
    ''' Places the copy on the target segment and stamps _segmentSite as asset_org_site across the
    ''' template tables. It needs the asset row from initializeStaticTabs and at least one row in
    ''' each table it indexes directly.
    ''' </summary>
    Private Sub FillOutAssetOnSegment()
        ' Despite its name, this holds the current UTC time, which convertTestDateTime turns into
        ' the install timestamp.
        Dim past_week = (Now.ToUniversalTime)
        Dim local_time_now = General.convertTestDateTime(past_week)
        Dim assets_on_segment_dataset As DataSet
        Dim asset_on_seg_count, new_order_seq As Integer

        assets_on_segment_dataset = _pdo.getAssetsOnSegmentList(_segmentSite, _segmentUUID)
        asset_on_seg_count = assets_on_segment_dataset.Tables(0).Rows.Count
        ' The next sequence number follows the last row returned, not the largest value. For
        ' example, if three rows come back and the third has ordering_seq 7, the copy gets 8; an
        ' empty list starts at 1.
        If asset_on_seg_count < 1 Then
            new_order_seq = 1
        Else
            new_order_seq = assets_on_segment_dataset.Tables(0).Rows(asset_on_seg_count - 1).Item("ordering_seq") + 1
        End If
        'Add assets on segments info to the assets on segment table
        _dsAssetTemplate.Tables("asset_on_segment").Rows.Clear()
        ' The table has just been cleared, so this is the only placement row the copy carries.
        Dim newRow = _dsAssetTemplate.Tables("asset_on_segment").NewRow
        newRow("asset_org_site") = _segmentSite
        newRow("segment_site") = _segmentSite
        newRow("segment_uuid") = _segmentUUID
        ' Install fields take the agent of the UI's active selection, so that agent has to be set
        ' before this runs.
        newRow.Item("installed_by_agent_site") = _ui.activeselection.agent.agent_org_site
        newRow.Item("installed_by_agent_uuid") = _ui.activeselection.agent.agent_uuid
        newRow.Item("gmt_installed") = local_time_now
        newRow.Item("lc_ordering_seq") = new_order_seq
        newRow.Item("lc_status") = 1
        newRow.Item("lc_install_status_id") = 1
        newRow.Item("rstat_type_code") = 1
        ' Unlike the other template rows, this row is pending in every app mode.
        newRow.Item("lc_ispending") = 1
        _dsAssetTemplate.Tables("asset_on_segment").Rows.Add(newRow)


        ' Rows(0) is the asset row added by initializeStaticTabs and throws if the table is empty.
        Dim asset_row = _dsAssetTemplate.Tables("asset").Rows(0)
        asset_row.Item("asset_org_site") = _segmentSite

        For Each temp_row As DataRow In _dsAssetTemplate.Tables("asset_chr_tmp").Rows
            temp_row.Item("asset_org_site") = _segmentSite
            If _ui.activeSelection.appMode = 2 Then ' asset_mode
                temp_row.Item("lc_IsPending") = 1
            Else
                temp_row.Item("lc_IsPending") = 0
            End If
        Next
        For Each temp_row As DataRow In _dsAssetTemplate.Tables("asset_num_tmp").Rows
            temp_row.Item("asset_org_site") = _segmentSite
            If _ui.activeSelection.appMode = 2 Then ' asset_mode
                temp_row.Item("lc_IsPending") = 1
            Else
                temp_row.Item("lc_IsPending") = 0
            End If
        Next
        ' Test-setup and test-location rows only get the site here; their pending flag was already
        ' set when they were created.
        For Each temp_row As DataRow In _dsAssetTemplate.Tables("q_belmemex_ts_num_data_by_asset").Rows
            temp_row.Item("asset_org_site") = _segmentSite
        Next

        For Each temp_row As DataRow In _dsAssetTemplate.Tables("q_belmemex_ts_test_locations_by_asset_id").Rows
            temp_row.Item("asset_org_site") = _segmentSite
        Next

        For Each temp_row As DataRow In _dsAssetTemplate.Tables("q_belmemex_ts_probe").Rows
            temp_row.Item("asset_org_site") = _segmentSite
            ' Overwrites the 0 set in FillOutTSProbes, so this has to run after the probe rows
            ' exist for every probe to end up at -1.
            temp_row.Item("probe_id") = -1
        Next

        ' This requires at least one row in q_belmemex_aa_asset_tmp, otherwise Rows(0) throws.
        Dim temp_q_belmemex_aa_asset_row As DataRow = _dsAssetTemplate.Tables("q_belmemex_aa_asset_tmp").Rows(0)
        temp_q_belmemex_aa_asset_row.Item("asset_org_site") = _segmentSite

    End Sub

    ''' <summary>
    ''' Adds one row to new_asset_aa_dataset for each global mloc whose base type, section and calc
    ''' type match, and skips mlocs already present. For example, global rows A and B share base
    ''' type, section and calc type, with values "10" and "20". The call for A adds both mlocs with
    ''' "10", and the call for B finds them present, so "10" stays.
    ''' </summary>
    Private Sub AddRows(belmemex_mloc_base_type_id As String, belmemex_as_sect_id As String, calc_type As String, new_val As String, global_dataset As DataSet, ByRef new_asset_aa_dataset As DataSet)
        Dim new_asset_row As DataRow
        Dim row_select() As DataRow
        Dim row_select_temp() As DataRow
        ' Filters are built by string concatenation with each value quoted, so every value is
        ' matched as text.
        row_select = global_dataset.Tables("q_belmemex_aa_mlocs_by_belmemex_global").Select("belmemex_mloc_base_type_id = '" & belmemex_mloc_base_type_id & "' and " & _
                                                                                    "belmemex_as_sect_id = '" & belmemex_as_sect_id & "' and " & _
                                                                                    "calc_type ='" & calc_type & "'")

        For Each temp_row As DataRow In row_select
            row_select_temp = new_asset_aa_dataset.Tables(0).Select("belmemex_mloc_id = '" & temp_row("belmemex_mloc_id") & "' and " & _
                                                                    "belmemex_as_sect_id = '" & belmemex_as_sect_id & "' and " & _
                                                                    "calc_type_id ='" & calc_type & "'")

            ' Duplicate check on mloc id, section and calc type; calc_type equals temp_row's
            ' calc_type here, because the outer filter already matched it.
            If row_select_temp.Length <= 0 Then

                new_asset_row = new_asset_aa_dataset.Tables(0).NewRow
                new_asset_row.Item("belmemex_mloc_id") = temp_row("belmemex_mloc_id")
                new_asset_row.Item("calc_type_id") = temp_row("calc_type")
                new_asset_row.Item("severity_rank_id") = temp_row("severity_rank")
                new_asset_row.Item("belmemex_as_sect_id") = belmemex_as_sect_id
                new_asset_row.Item("value") = new_val
                ' Values come from the matching global row; only the section and the value come
                ' from the caller.
                new_asset_row.Item("rstat_type_code") = temp_row("rstat_type_code")
                new_asset_aa_dataset.Tables(0).Rows.Add(new_asset_row)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Packs one source/target pair into a one-row Merge table, where only the target side carries
    ''' a segment, and passes it to the DataSync component's pdmasingleassetmerge method with False.
    ''' Afterwards it yields to the UI message loop.
    ''' </summary>
    Private Sub mergeAssets(source_asset_org_site As String, source_asset_uuid As String, source_as_db_site As String, source_db_id As String, source_as_type_code As String,
                             target_asset_org_site As String, target_asset_uuid As String, target_as_db_site As String, target_db_id As String, target_as_type_code As String,
                            target_segment_site As String, target_segment_uuid As String)
        Dim DataSyncComponent = (_ui.getComponentRef("DataSync"))
        Dim mergeDataSet As New DataSet
        Dim mergeRow As DataRow

        mergeDataSet.Tables.Add("Merge")
        mergeDataSet.Tables("Merge").Columns.Add("to_asset_org_site")
        mergeDataSet.Tables("Merge").Columns.Add("to_asset_UUID")
        mergeDataSet.Tables("Merge").Columns.Add("to_as_db_id")
        mergeDataSet.Tables("Merge").Columns.Add("to_as_db_site")
        mergeDataSet.Tables("Merge").Columns.Add("to_as_type_code")
        mergeDataSet.Tables("Merge").Columns.Add("to_segment_site")
        mergeDataSet.Tables("Merge").Columns.Add("to_segment_uuid")
        mergeDataSet.Tables("Merge").Columns.Add("from_asset_org_site")
        mergeDataSet.Tables("Merge").Columns.Add("from_asset_UUID")
        mergeDataSet.Tables("Merge").Columns.Add("from_as_db_id")
        mergeDataSet.Tables("Merge").Columns.Add("from_as_db_site")
        mergeDataSet.Tables("Merge").Columns.Add("from_as_type_code")
        mergeRow = mergeDataSet.Tables("Merge").NewRow
        mergeRow.Item("to_asset_org_site") = target_asset_org_site
        mergeRow.Item("to_asset_UUID") = target_asset_uuid
        mergeRow.Item("to_as_db_site") = target_as_db_site
        mergeRow.Item("to_as_db_id") = target_db_id
        mergeRow.Item("to_as_type_code") = target_as_type_code
        mergeRow.Item("to_segment_site") = target_segment_site
        mergeRow.Item("to_segment_uuid") = target_segment_uuid
        mergeRow.Item("from_asset_org_site") = source_asset_org_site
        mergeRow.Item("from_asset_UUID") = source_asset_uuid
        mergeRow.Item("from_as_db_site") = source_as_db_site
        mergeRow.Item("from_as_db_id") = source_db_id
        mergeRow.Item("from_as_type_code") = source_as_type_code
        mergeDataSet.Tables("Merge").Rows.Add(mergeRow)
        ' The columns are untyped strings, so every identifier is passed as text.
        DataSyncComponent.methodInterface("pdmasingleassetmerge", mergeDataSet, False)
        Application.DoEvents()
    End Sub


End Class
