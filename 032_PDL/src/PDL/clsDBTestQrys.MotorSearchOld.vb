Imports System.Data.SqlClient

Namespace PDL
Partial Public Class clsDBTestQrys

    Public Function q_belmemex_motor_search_old(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object,
                                        Optional ByVal asset_list_dataset As DataSet = Nothing,
                                        Optional ByVal np_num_dataset As DataSet = Nothing,
                                        Optional ByVal np_chr_dataset As DataSet = Nothing,
                                        Optional ByVal num_data_dataset As DataSet = Nothing,
                                        Optional ByVal severity_dataset As DataSet = Nothing,
                                        Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim selectCmd As New SqlClient.SqlCommand
        Dim whereClause As String = ""

        'constant values for this procedure
        ' DEPRECATED
        Dim lc_status_not As Boolean = False
        Dim search_all As Integer
        Dim lngNum As Integer
        Dim test_date As Boolean
        Dim as_type As Boolean = False
        Dim window As Integer
        Dim count_only As Boolean
        Dim test_type As Boolean
        Dim search_all_tests As Boolean
        Dim np_chr_data As Boolean = False

        Dim DaMotors As New SqlClient.SqlDataAdapter
        Dim whereClauseKW As String = ""
        Dim whereClauseHP As String = ""
        Dim whereClauseVoltage As String = ""
        Dim whereClauseFLA As String = ""
        Dim whereClauseSpeed As String = ""
        Dim whereClauseNP As String = ""
        Dim whereClauseNPNum As String = ""
        Dim whereClauseNPChr As String = ""
        Dim whereClauseAsset As String = ""
        Dim whereClauseTestType As String = ""
        Dim whereClauseAssetTag As String = ""
        Dim whereClauseTestDate As String = ""
        Dim whereClauseSeverity As String = ""
        Dim whereClauseSiteCode As String = ""
        Dim secondWhereClauseAssetTag As String = ""
        Dim test_type_id As Integer
        Dim empty_list As Boolean = False
        Dim match_all As Boolean

        Dim test_date_gmt As String = ""

        Dim searchstring As String

        lc_status_not = False
        np_chr_data = False
        test_type = False
        test_date = False
        as_type = False

        whereClauseKW = "SELECT distinct asset_num_data.data_value as 'KW', asset_num_data.asset_org_site, asset_num_data.asset_UUID " &
            "FROM asset_num_data INNER JOIN ref_BelmeMex_as_nc_type ON asset_num_data.an_db_site = ref_BelmeMex_as_nc_type.anc_db_site " &
            "AND  asset_num_data.an_db_id = ref_BelmeMex_as_nc_type.anc_db_id AND asset_num_data.an_type_code = " &
            "ref_BelmeMex_as_nc_type.anc_type_code INNER JOIN asset ON asset_num_data.asset_org_site = asset.asset_org_site AND " &
            "asset_num_data.asset_UUID = asset.UUID WHERE (ref_BelmeMex_as_nc_type.num_or_chr = 'N') AND (ref_BelmeMex_as_nc_type.belmemex_as_nc_type_id = 7) "

        whereClauseHP = "SELECT distinct asset_num_data.data_value as 'HP', asset_num_data.asset_org_site, asset_num_data.asset_UUID " &
            "FROM asset_num_data INNER JOIN ref_BelmeMex_as_nc_type ON asset_num_data.an_db_site = ref_BelmeMex_as_nc_type.anc_db_site " &
            "AND  asset_num_data.an_db_id = ref_BelmeMex_as_nc_type.anc_db_id AND asset_num_data.an_type_code = " &
            "ref_BelmeMex_as_nc_type.anc_type_code INNER JOIN asset ON asset_num_data.asset_org_site = asset.asset_org_site AND " &
            "asset_num_data.asset_UUID = asset.UUID WHERE (ref_BelmeMex_as_nc_type.num_or_chr = 'N') AND (ref_BelmeMex_as_nc_type.belmemex_as_nc_type_id = 8) "

        whereClauseVoltage = "SELECT distinct asset_num_data.data_value as 'Voltage', asset_num_data.asset_org_site, asset_num_data.asset_UUID " &
            "FROM asset_num_data INNER JOIN ref_BelmeMex_as_nc_type ON asset_num_data.an_db_site = ref_BelmeMex_as_nc_type.anc_db_site " &
            "AND  asset_num_data.an_db_id = ref_BelmeMex_as_nc_type.anc_db_id AND asset_num_data.an_type_code = " &
            "ref_BelmeMex_as_nc_type.anc_type_code INNER JOIN asset ON asset_num_data.asset_org_site = asset.asset_org_site AND " &
            "asset_num_data.asset_UUID = asset.UUID WHERE (ref_BelmeMex_as_nc_type.num_or_chr = 'N') AND (ref_BelmeMex_as_nc_type.belmemex_as_nc_type_id = 9) "

        whereClauseFLA = "SELECT distinct asset_num_data.data_value as 'FLA', asset_num_data.asset_org_site, asset_num_data.asset_UUID " &
            "FROM asset_num_data INNER JOIN ref_BelmeMex_as_nc_type ON asset_num_data.an_db_site = ref_BelmeMex_as_nc_type.anc_db_site " &
            "AND  asset_num_data.an_db_id = ref_BelmeMex_as_nc_type.anc_db_id AND asset_num_data.an_type_code = " &
            "ref_BelmeMex_as_nc_type.anc_type_code INNER JOIN asset ON asset_num_data.asset_org_site = asset.asset_org_site AND " &
            "asset_num_data.asset_UUID = asset.UUID WHERE (ref_BelmeMex_as_nc_type.num_or_chr = 'N') AND (ref_BelmeMex_as_nc_type.belmemex_as_nc_type_id = 10) "

        whereClauseSpeed = "SELECT distinct asset_num_data.data_value as 'Speed', asset_num_data.asset_org_site, asset_num_data.asset_UUID " &
            "FROM asset_num_data INNER JOIN ref_BelmeMex_as_nc_type ON asset_num_data.an_db_site = ref_BelmeMex_as_nc_type.anc_db_site " &
            "AND  asset_num_data.an_db_id = ref_BelmeMex_as_nc_type.anc_db_id AND asset_num_data.an_type_code = " &
            "ref_BelmeMex_as_nc_type.anc_type_code INNER JOIN asset ON asset_num_data.asset_org_site = asset.asset_org_site AND " &
            "asset_num_data.asset_UUID = asset.UUID WHERE (ref_BelmeMex_as_nc_type.num_or_chr = 'N') AND (ref_BelmeMex_as_nc_type.belmemex_as_nc_type_id = 13) "

        'set SQL parameter variables
        For i = 0 To UBound(sql_parameters)

            If sql_parameters(i, 1) <> "" Then

                Select Case UCase(RTrim(sql_parameters(i, 0)))

                    Case "COUNT_ONLY"

                        If sql_parameters(i, 1) = 1 Then
                            count_only = True
                        End If

                    Case "SEARCH_ALL"

                        If sql_parameters(i, 1) = 1 Then
                            search_all_tests = True
                        Else
                            search_all_tests = False
                        End If

                    Case "TEST_TYPE_ID"

                        test_type = True
                        test_type_id = sql_parameters(i, 1)

                    Case "SITE_CODE"
                        whereClauseSiteCode = Replace(CStr(sql_parameters(i, 1)), "'", "''")

                    Case "MATCH_ALL"

                        If sql_parameters(i, 1) = "0" Then
                            match_all = False
                        Else
                            match_all = True
                        End If

                    Case "GMT_EVENT"

                        test_date = True
                        test_date_gmt = Replace(CStr(sql_parameters(i, 1)), "'", "''")

                    Case "DATESEARCHTYPE"

                        window = sql_parameters(i, 1)

                    Case "BELMEMEX_AS_TYPE_ID"

                        whereClauseAssetTag = "SELECT asset.asset_org_site, asset.UUID FROM ref_BelmeMex_asset_type INNER JOIN asset ON ref_BelmeMex_asset_type.as_db_site = asset.as_db_site AND " &
                        "ref_BelmeMex_asset_type.as_db_id =asset.as_db_id AND ref_BelmeMex_asset_type.as_type_code = asset.as_type_code  WHERE ref_BelmeMex_asset_type.belmemex_as_type_id = " & CLng(sql_parameters(i, 1))
                        as_type = True

                    Case "LAST_N_DATA"

                        lngNum = sql_parameters(i, 1)

                    Case Else

                        whereClause = whereClause & "BelmeMex_test_event." & sql_parameters(i, 0) & "='" & sql_parameters(i, 1) & "' and "

                End Select

            End If

        Next i

        'put together asset list where clause

        If Not asset_list_dataset Is Nothing Then
            If asset_list_dataset.Tables(0).Rows.Count > 0 Then
                whereClauseAsset = " Select asset_org_site, UUID from asset INNER JOIN ref_BelmeMex_asset_type ON asset.as_db_site = ref_BelmeMex_asset_type.as_db_site AND  " &
                "asset.as_db_id = ref_BelmeMex_asset_type.as_db_id AND asset.as_type_code = ref_BelmeMex_asset_type.as_type_code where "
                For i = 0 To asset_list_dataset.Tables(0).Rows.Count - 1
                    Select Case UCase(RTrim(asset_list_dataset.Tables(0).Rows(i)(0)))
                        Case "BELMEMEX_AS_TYPE_ID"
                            whereClauseAsset = whereClauseAsset & "ref_BelmeMex_asset_type." & asset_list_dataset.Tables(0).Rows(i)(0) & "=" & CLng(asset_list_dataset.Tables(0).Rows(i)(1)) & "  and "
                        Case "LC_MANU_ID"
                            whereClauseAsset = whereClauseAsset & "asset." & asset_list_dataset.Tables(0).Rows(i)(0) & "=" & CLng(asset_list_dataset.Tables(0).Rows(i)(1)) & "  and "
                        Case "LC_CRITICALITY"
                            whereClauseAsset = whereClauseAsset & "(asset." & asset_list_dataset.Tables(0).Rows(i)(0) & " " & SafeCompareOp(asset_list_dataset.Tables(0).Rows(i)(2)) & " '" & Replace(asset_list_dataset.Tables(0).Rows(i)(1).ToString(), "'", "''") & "' and asset.lc_criticality is not null and asset.lc_criticality < 'zzzzz') and "
                        Case Else
                            whereClauseAsset = whereClauseAsset & "asset." & ColumnName(asset_list_dataset.Tables(0).Rows(i)(0)) & "=N'" & Replace(asset_list_dataset.Tables(0).Rows(i)(1).ToString(), "'", "''") & "' and "
                    End Select
                Next i

                'remove extra and from where clause
                whereClauseAsset = ClsUtil.removeLastAndORInString(whereClauseAsset)
                secondWhereClauseAssetTag = secondWhereClauseAssetTag & " inner join #asset_tmp on #display.asset_org_site = #asset_tmp.asset_org_site and #display.asset_UUID = #asset_tmp.asset_UUID"
            End If
        End If

        'determine if where clause needs date suppression
        If Not np_num_dataset Is Nothing And Not np_chr_dataset Is Nothing Then
            If np_num_dataset.Tables(0).Rows.Count > 0 Or np_chr_dataset.Tables(0).Rows.Count > 0 Then
                lc_status_not = True
            End If
        End If

        'Loop to create num, np where clauses and testdate where clause
        If Not np_num_dataset Is Nothing Then
            If np_num_dataset.Tables(0).Rows.Count > 0 Then
                For i = 0 To np_num_dataset.Tables(0).Rows.Count - 1
                    lc_status_not = True
                    ' Updated for Schema 3.1
                    searchstring = np_num_dataset.Tables(0).Rows(i)(0)
                    Select Case searchstring
                        Case 7
                            If np_num_dataset.Tables(0).Rows(i)(2) & np_num_dataset.Tables(0).Rows(i)(1) > "" Then
                                whereClauseKW = whereClauseKW & " and (asset_num_data.data_value " & SafeNumCriteria(np_num_dataset.Tables(0).Rows(i)(2), np_num_dataset.Tables(0).Rows(i)(1)) & ")"
                            End If
                        Case 8
                            whereClauseHP = whereClauseHP & " and (asset_num_data.data_value " & SafeNumCriteria(np_num_dataset.Tables(0).Rows(i)(2), np_num_dataset.Tables(0).Rows(i)(1)) & ")"
                        Case 9
                            whereClauseVoltage = whereClauseVoltage & " and (asset_num_data.data_value " & SafeNumCriteria(np_num_dataset.Tables(0).Rows(i)(2), np_num_dataset.Tables(0).Rows(i)(1)) & ")"
                        Case 10
                            whereClauseFLA = whereClauseFLA & " and (asset_num_data.data_value " & SafeNumCriteria(np_num_dataset.Tables(0).Rows(i)(2), np_num_dataset.Tables(0).Rows(i)(1)) & ")"
                        Case 13
                            whereClauseSpeed = whereClauseSpeed & " and (asset_num_data.data_value " & SafeNumCriteria(np_num_dataset.Tables(0).Rows(i)(2), np_num_dataset.Tables(0).Rows(i)(1)) & ")"
                    End Select
                Next
            End If
        End If

        secondWhereClauseAssetTag = secondWhereClauseAssetTag & " inner join #KW on #display.asset_org_site = #KW.asset_org_site and #display.asset_UUID = #KW.asset_UUID " &
            "inner join #HP on #display.asset_org_site = #HP.asset_org_site and #display.asset_UUID = #HP.asset_UUID " &
            "inner join #Voltage on #display.asset_org_site = #Voltage.asset_org_site and #display.asset_UUID = #Voltage.asset_UUID " &
            "inner join #FLA on #display.asset_org_site = #FLA.asset_org_site and #display.asset_UUID = #FLA.asset_UUID " &
            "inner join #Speed on #display.asset_org_site = #Speed.asset_org_site and #display.asset_UUID = #Speed.asset_UUID"

        'BUILD CHR NP QUERY
        If Not np_chr_dataset Is Nothing Then
            If np_chr_dataset.Tables(0).Rows.Count > 0 Then
                np_chr_data = True
                whereClauseNPChr = _clsDBGlobs.BuildParamList("NPChr", np_chr_dataset, 0, False, False, False)
                whereClauseNPChr = "SELECT distinct asset_chr_data.asset_org_site, asset_chr_data.asset_UUID FROM asset_chr_data INNER JOIN ref_BelmeMex_as_nc_type ON asset_chr_data.ac_db_site = ref_BelmeMex_as_nc_type.anc_db_site AND " &
                "asset_chr_data.ac_db_id = ref_BelmeMex_as_nc_type.anc_db_id AND asset_chr_data.ac_type_code = ref_BelmeMex_as_nc_type.anc_type_code WHERE " & whereClauseNPChr
                secondWhereClauseAssetTag = secondWhereClauseAssetTag & " inner join #np_chr_tmp on #display.asset_org_site = #np_chr_tmp.asset_org_site and #display.asset_UUID = #np_chr_tmp.asset_UUID"
            End If
        End If


        'START BUILDING SQL QUERY
        'if search all is not selected, but test type is specified, build the where clause list of units with or without
        'the test type in their history
        If test_type_id > 0 Then

            'deal with tests in event year
            whereClauseTestType = "select distinct asset.asset_org_site, asset.UUID from asset WHERE asset.UUID "

            'Has this motor ever been tested with the test requested
            If window = 1 Then
                whereClauseTestType = whereClauseTestType & " not in (select asset.UUID from asset inner join BelmeMex_test_event ON " &
                "asset.asset_org_site = BelmeMex_test_event.asset_org_site AND asset.UUID = BelmeMex_test_event.asset_UUID " &
                "where BelmeMex_test_event.test_type_id = " & test_type_id
            Else
                whereClauseTestType = whereClauseTestType & " in (select asset.UUID from asset inner join BelmeMex_test_event ON " &
                "asset.asset_org_site = BelmeMex_test_event.asset_org_site AND asset.UUID = BelmeMex_test_event.asset_UUID " &
                "where BelmeMex_test_event.test_type_id = " & test_type_id
            End If


            'was it performed in the designated event year
            If search_all > 0 Then

                whereClauseTestType = whereClauseTestType & " and BelmeMex_test_event.belmemex_as_sect_id = " & search_all

            End If

            'does it consider data in years other than the event year
            If window = 2 Then

                whereClauseTestType = whereClauseTestType & " and BelmeMex_test_event.gmt_event > '" & test_date_gmt & "')"

            ElseIf window = 0 Or window = 1 Then

                whereClauseTestType = whereClauseTestType & ")"

            End If

            secondWhereClauseAssetTag = secondWhereClauseAssetTag & " inner join #test_tmp on #display.asset_org_site = #test_tmp.asset_org_site and #display.asset_UUID = #test_tmp.asset_UUID"


        End If

        'if no test type is selected, build the where clause to return motors without regard to test type
        If test_type_id = 0 Then

            Select Case window

                Case 1

                    whereClauseTestDate = "SELECT distinct asset.asset_org_site, asset.UUID FROM asset WHERE asset.UUID not in (select distinct asset.UUID from asset inner join BelmeMex_test_event ON " &
                    "asset.asset_org_site = BelmeMex_test_event.asset_org_site AND asset.UUID = BelmeMex_test_event.asset_UUID where gmt_event > '" & test_date_gmt & "')"
                    secondWhereClauseAssetTag = secondWhereClauseAssetTag & " inner join #test_date_tmp on #display.asset_org_site = #test_date_tmp.asset_org_site " &
                        "and #display.asset_UUID = #test_date_tmp.asset_UUID"

                Case 2

                    whereClauseTestDate = "SELECT DISTINCT BelmeMex_test_event.asset_org_site, BelmeMex_test_event.asset_UUID FROM BelmeMex_test_event where gmt_event > '" & test_date_gmt & "'"
                    secondWhereClauseAssetTag = secondWhereClauseAssetTag & " inner join #test_date_tmp on #display.asset_org_site = #test_date_tmp.asset_org_site and #display.asset_UUID = " &
                    "#test_date_tmp.asset_UUID"

            End Select

        End If

        'build num data where clause from dataset
        ' DEPRECATED
        If Not num_data_dataset Is Nothing Then
            If num_data_dataset.Tables(0).Rows.Count > 0 Then

                'DEPRECATED SECTION
                'In order to find all assets with any test type having data ALL of the criteria found in the num data dataset, the search area is narrowed to the motors that have passed the narrowing criteria
                'In order to get the motors that have all of the attributes from the num data we incorporated an Or from a UNION of constructed sql statements.
                'January 2013: the UNION approach did not work in cases where criteria existed in both methods for both the search all and non search all cases.
                'The UNION included a where criteria for included test types, whether the search type was all or any. This was incorrect since in the 'All(Or)' cases, those are the types included in the company search criteria - not all assets
                'The resolution was to break the query into 2 cases - all(and) or all(Or).  The each statement creates a temp table to be used in the final query
                'Both statements are acutally constructed out of a temp table to be used in the final query.
                'We decided to write both statements for all cases.  We also decided not to remove previous code until we were sure the new cases were working

                'If Match All, use the DatasetSearch_num_data to create the num data where clause
                If match_all Then
                    Dim LastCriteria As String = ""
                    whereClauseNP = "Select DISTINCT BelmeMex_test_event.asset_org_site, BelmeMex_test_event.asset_UUID FROM BelmeMex_test_event " &
                                    "INNER JOIN mevent_num_data ON BelmeMex_test_event.gmt_event = mevent_num_data.gmt_event " &
                                    "INNER JOIN meas_location ON BelmeMex_test_event.asset_org_site = meas_location.asset_org_site " &
                                    "AND BelmeMex_test_event.asset_UUID = meas_location.asset_UUID AND mevent_num_data.meas_loc_site = meas_location.meas_loc_site AND mevent_num_data.meas_loc_UUID " &
                                    "= meas_location.UUID INNER JOIN ref_BelmeMex_meas_loc ON meas_location.lc_belmemex_mloc_id = ref_BelmeMex_meas_loc.belmemex_mloc_id AND " &
                                    "meas_location.lc_belmemex_as_sect_id = ref_BelmeMex_meas_loc.belmemex_as_sect_id INNER JOIN ref_BelmeMex_meas_loc_type " &
                                    "ON ref_BelmeMex_meas_loc.belmemex_mloc_type_id = ref_BelmeMex_meas_loc_type.belmemex_mloc_type_id WHERE "
                    For intTmp As Integer = 0 To num_data_dataset.Tables(0).Rows.Count - 1
                        With num_data_dataset.Tables(0).Rows(intTmp)
                            LastCriteria = LastCriteria & " BelmeMex_test_event.asset_UUID in  (" &
                                                            "Select DISTINCT BelmeMex_test_event.asset_UUID FROM BelmeMex_test_event " &
                                                            "INNER JOIN mevent_num_data ON BelmeMex_test_event.gmt_event = mevent_num_data.gmt_event " &
                                                            "INNER JOIN meas_location ON BelmeMex_test_event.asset_org_site = meas_location.asset_org_site " &
                                                            "AND BelmeMex_test_event.asset_UUID = meas_location.asset_UUID AND mevent_num_data.meas_loc_site = meas_location.meas_loc_site AND mevent_num_data.meas_loc_UUID " &
                                                            "= meas_location.UUID INNER JOIN ref_BelmeMex_meas_loc ON meas_location.lc_belmemex_mloc_id = ref_BelmeMex_meas_loc.belmemex_mloc_id AND " &
                                                            "meas_location.lc_belmemex_as_sect_id = ref_BelmeMex_meas_loc.belmemex_as_sect_id INNER JOIN ref_BelmeMex_meas_loc_type " &
                                                            "ON ref_BelmeMex_meas_loc.belmemex_mloc_type_id = ref_BelmeMex_meas_loc_type.belmemex_mloc_type_id " &
                                                            "WHERE (mevent_num_data.lc_status = 0 and ref_BelmeMex_meas_loc_type.belmemex_mloc_base_type_id =" & CLng(.Item(0)) & " and " &
                                                            "mevent_num_data.data_value " & SafeNumCriteria(.Item(2), .Item(1)) & ") " & ")"
                            If intTmp < num_data_dataset.Tables(0).Rows.Count - 1 Then
                                LastCriteria = LastCriteria & " AND "
                            End If
                        End With

                    Next
                    whereClauseNP = whereClauseNP & LastCriteria

                    'If Match Any, use  BuilParamList to create the where clause
                Else
                    whereClauseNP = _clsDBGlobs.BuildParamList("Search_num_data", num_data_dataset, 0, False, False, match_all)
                    whereClauseNP = "Select DISTINCT BelmeMex_test_event.asset_org_site, BelmeMex_test_event.asset_UUID FROM BelmeMex_test_event " &
                                    "INNER JOIN mevent_num_data ON BelmeMex_test_event.gmt_event = mevent_num_data.gmt_event " &
                                    "INNER JOIN meas_location ON BelmeMex_test_event.asset_org_site = meas_location.asset_org_site " &
                                    "AND BelmeMex_test_event.asset_UUID = meas_location.asset_UUID AND mevent_num_data.meas_loc_site = meas_location.meas_loc_site AND mevent_num_data.meas_loc_UUID " &
                                    "= meas_location.UUID INNER JOIN ref_BelmeMex_meas_loc ON meas_location.lc_belmemex_mloc_id = ref_BelmeMex_meas_loc.belmemex_mloc_id AND " &
                                    "meas_location.lc_belmemex_as_sect_id = ref_BelmeMex_meas_loc.belmemex_as_sect_id INNER JOIN ref_BelmeMex_meas_loc_type " &
                                    "ON ref_BelmeMex_meas_loc.belmemex_mloc_type_id = ref_BelmeMex_meas_loc_type.belmemex_mloc_type_id WHERE " & whereClauseNP
                End If

                'DEPRECATED SECTION
                'add condition for windowing for any num data criteria
                If window = 0 And test_type_id > 0 Then
                    whereClauseNP = whereClauseNP & " and BelmeMex_test_event.gmt_event = (select max(gmt_event) from " &
                    "belmemex_test_event i where (i.test_type_id = " & test_type_id & ") AND BelmeMex_test_event.asset_org_site = i.asset_org_site and " &
                    "BelmeMex_test_event.asset_UUID = i.asset_UUID) "
                End If

                ' END DEPRECATED
                secondWhereClauseAssetTag = secondWhereClauseAssetTag & " inner join #num_data_tmp " &
                    "on #display.asset_org_site = #num_data_tmp.asset_org_site and #display.asset_UUID = #num_data_tmp.asset_UUID"

            End If

        End If

        'BUILD SEVERITY QUERY
        If Not severity_dataset Is Nothing Then
            If severity_dataset.Tables(0).Rows.Count > 0 Then
                whereClauseSeverity = _clsDBGlobs.BuildParamList("Severity", severity_dataset, 0, False, False, False)
                whereClauseSeverity = "SELECT distinct asset.asset_org_site, asset.UUID FROM asset where " & whereClauseSeverity
                secondWhereClauseAssetTag = secondWhereClauseAssetTag & " inner join #severity_tmp on #display.asset_org_site = #severity_tmp.asset_org_site and #display.asset_UUID = #severity_tmp.asset_UUID"
            End If
        End If


        'add window to users parameters for conditions not considering previous data
        'and an asset_type_id was passed

        If as_type Then

            If match_all Then

                secondWhereClauseAssetTag = secondWhereClauseAssetTag & " inner join #as_type_tmp on #display.asset_org_site = #as_type_tmp.asset_org_site and " &
                    "#display.asset_UUID = #as_type_tmp.asset_UUID"

            Else

                secondWhereClauseAssetTag = secondWhereClauseAssetTag & " left outer join #as_type_tmp on #display.asset_org_site = #as_type_tmp.asset_org_site and " &
                    "#display.asset_UUID = #as_type_tmp.asset_UUID"

            End If

        End If

        'construct final query
        ' EDITED FOR SCHEMA 3.1

        If Not count_only Then

            secondWhereClauseAssetTag = "select asset.as_db_site, asset.as_db_id, asset.as_type_code, asset.lc_health_level_id," &
                "asset.lc_criticality, asset.lc_circuit, asset.lc_user_as_tag, " &
                "segment_on_site.site_code as segment_site, asset_on_segment.segment_uuid, " &
                "ref_BelmeMex_asset_class.belmemex_as_class_name, health_level_type.name, " &
                "asset_on_segment.gmt_removed, #display.asset_org_site,#display.asset_UUID,#display.user_tag_ident, #KW.KW, #HP.HP, #Voltage.Voltage, #FLA.FLA, #Speed.Speed from #display " &
                "INNER JOIN asset on #display.asset_UUID = asset.UUID " &
                "INNER JOIN asset_on_segment ON asset.UUID = asset_on_segment.asset_UUID " &
                "INNER JOIN ref_BelmeMex_asset_type ON asset.as_db_site = ref_BelmeMex_asset_type.as_db_site AND " &
                "asset.as_db_id = ref_BelmeMex_asset_type.as_db_id AND asset.as_type_code = ref_BelmeMex_asset_type.as_type_code " &
                "INNER JOIN ref_BelmeMex_asset_class ON ref_BelmeMex_asset_type.belmemex_as_class_id = ref_BelmeMex_asset_class.belmemex_as_class_id " &
                "INNER JOIN health_level_type ON asset.lc_health_level_id = health_level_type.health_lev_type_code " &
                "left join segment_on_site on asset_on_segment.segment_UUID= segment_on_site.segment_UUID " & secondWhereClauseAssetTag
            If whereClauseSiteCode <> "" Then
                secondWhereClauseAssetTag = secondWhereClauseAssetTag & " and segment_on_site.site_code = '" & whereClauseSiteCode & "'"
            End If

            secondWhereClauseAssetTag = secondWhereClauseAssetTag & " WHERE asset_on_segment.gmt_removed Is NULL order by #display.user_tag_ident"

        End If


        '---------------------------------
        'execute query and return dataset
        '---------------------------------
        'update for motor search

        Dim pcmdSearch As New SqlCommand

        pcmdSearch.CommandType = CommandType.StoredProcedure
        pcmdSearch.Connection = sql_connection
        pcmdSearch.CommandText = "sp_adv_motor_search"

        pcmdSearch.Parameters.Add("@test_type", SqlDbType.VarChar, 8000)
        pcmdSearch.Parameters("@test_type").Value = whereClauseTestType

        pcmdSearch.Parameters.Add("@as_type", SqlDbType.VarChar, 8000)
        pcmdSearch.Parameters("@as_type").Value = whereClauseAssetTag

        pcmdSearch.Parameters.Add("@np_num", SqlDbType.VarChar, 8000)
        pcmdSearch.Parameters("@np_num").Value = whereClauseNPNum

        ' Updated for Schema 3.1
        pcmdSearch.Parameters.Add("@KW", SqlDbType.VarChar, 8000)
        pcmdSearch.Parameters("@KW").Value = whereClauseKW

        pcmdSearch.Parameters.Add("@HP", SqlDbType.VarChar, 8000)
        pcmdSearch.Parameters("@HP").Value = whereClauseHP

        pcmdSearch.Parameters.Add("@Voltage", SqlDbType.VarChar, 8000)
        pcmdSearch.Parameters("@Voltage").Value = whereClauseVoltage

        pcmdSearch.Parameters.Add("@FLA", SqlDbType.VarChar, 8000)
        pcmdSearch.Parameters("@FLA").Value = whereClauseFLA

        pcmdSearch.Parameters.Add("@Speed", SqlDbType.VarChar, 8000)
        pcmdSearch.Parameters("@Speed").Value = whereClauseSpeed


        pcmdSearch.Parameters.Add("@np_chr", SqlDbType.NVarChar, 4000)
        pcmdSearch.Parameters("@np_chr").Value = whereClauseNPChr

        pcmdSearch.Parameters.Add("@asset", SqlDbType.NVarChar, 4000)
        pcmdSearch.Parameters("@asset").Value = whereClauseAsset

        pcmdSearch.Parameters.Add("@num_data", SqlDbType.VarChar, 8000)
        pcmdSearch.Parameters("@num_data").Value = whereClauseNP

        pcmdSearch.Parameters.Add("@Severity", SqlDbType.VarChar, 8000)
        pcmdSearch.Parameters("@Severity").Value = whereClauseSeverity

        pcmdSearch.Parameters.Add("@test_date", SqlDbType.VarChar, 8000)
        pcmdSearch.Parameters("@test_date").Value = whereClauseTestDate

        pcmdSearch.Parameters.Add("@select_string", SqlDbType.VarChar, 8000)
        If count_only Then
            secondWhereClauseAssetTag = "SELECT COUNT(*) FROM #display " & secondWhereClauseAssetTag
        End If
        pcmdSearch.Parameters("@select_string").Value = secondWhereClauseAssetTag

        'execute query and return dataset
        DaMotors.SelectCommand = pcmdSearch

        pcmdSearch.CommandTimeout = 100000

        If return_dataset Is Nothing Then return_dataset = New DataSet
        DaMotors.Fill(return_dataset, "q_belmemex_motor_search")
        Return return_dataset.Tables(0).Rows.Count

    End Function

    Private Function SafeNumCriteria(ByVal op As Object, ByVal value As Object) As String
        Return SafeCompareOp(op) & " " & Double.Parse(CStr(value), System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Function SafeCompareOp(ByVal op As Object) As String
        Dim strOp As String = Trim(CStr(op))
        Select Case strOp
            Case "=", "<", ">", "<=", ">=", "<>", "!="
            Case Else
                Throw New ArgumentException("Invalid comparison operator.")
        End Select
        Return strOp
    End Function

End Class
End Namespace
