' InsertPITest reads one test's summary values, per-point results and measurement-location
' mappings through the Access connection, and turns them into new meas_event, mevent_num_data and
' BelmeMex_sp_raw_data rows for the _sqlConnection SQL connection. Empty SQL tables filled by
' where 0 = 1 queries give the column layout, and new rows are added to them in memory.
' UpdateInOneTransaction then inserts the three tables inside one SqlTransaction, so a failure in
' any of them leaves none written. DARatio and PIIndex values of -1 and -2 go to dsInsertException
' instead of becoming numeric data, and so does row 1 when there are fewer than 120 points. After
' the write, InsertBelmemexTestEvent records the test event; errors are caught, logged to file
' number ifilenum and reported by a False return.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.Data.DBNull
Imports System.Math

Imports Microsoft
Imports System.Data.SqlClient

Partial Public Class clsconvert

    ''' <summary>
    ''' Converts one PI/DA test for a machine and test time into meas_event, mevent_num_data and
    ''' BelmeMex_sp_raw_data rows. It returns True when nothing matched and nothing was written. On
    ''' any exception it logs to file number ifilenum and returns False.
    ''' </summary>
    Public Function InsertPITest(ByRef AccessOleConnection As OleDbConnection, ByRef MeasLocSite As String, ByVal MeasLocId As Integer, ByRef AssetOrgSite As String, ByRef AssetUUId As String, ByRef MachineNumber As String, ByRef AssetType As Short, ByVal ifilenum As Short, ByRef MEventRow As DataRow) As Boolean

        ' We're only going to put a DAR test event and a PI single point test event in to the new db.
        Dim gmtNow As String = ""
        Dim gmtTestDate As String = ""
        Dim intResultCount As Short
        Dim intSqlResultCount As Short
        Dim iResultCount As Short
        Dim iTestType As Short
        Dim iTestTech As Short
        Dim sSQL As String = ""
        Dim myDataSet As New DataSet
        Dim MeasLocsDataSet As New DataSet
        Dim DADataSet As New DataSet
        Dim MELDataset As DataSet
        Dim MELData As DataSet
        Dim Spds As DataSet
        Dim dADataRow As DataRow

        ' DoEvents lets pending window messages run so the progress form repaints during a long
        ' conversion; the same pair is repeated after the write.
        _progressFormInstance.lblProgress.Text = "Inserting PI Test" ' 8/13/15

        Application.DoEvents()

        Try
            Dim strEvent As String = ""

            ' gmtNow stamps gmt_last_updated on every new row, and gmtTestDate (the test time in
            ' GMT, formatted by FormatDate style 2) is the gmt_event shared by all rows written
            ' for this test.
            gmtNow = clsUtil.GetNowGMT()
            gmtTestDate = clsUtil.ConvertToGMT(MEventRow.Item("TestDateTime"), Nothing)
            gmtTestDate = clsUtil.FormatDate(gmtTestDate, 2) '8/21/12

            'Get the overall AssetID
            strEvent = "SELECT conv_ref_mlocs.AssetId, 'AssetUUID' as [AssetUUID]," &
                        "conv_ref_mlocs.belmemex_mloc_id, conv_ref_mlocs.meas_loc_id, " &
                        "conv_ref_mlocs.ml_db_site, conv_ref_mlocs.ml_db_id, " &
                        "conv_ref_mlocs.ml_type_code, conv_ref_mlocs.meas_loc_site, " &
                        "conv_ref_point_info.point_type, [Test Info].TestDateTime " &
                        "FROM ((conv_ref_mlocs INNER JOIN conv_ref_point_info " &
                        "ON (conv_ref_mlocs.belmemex_mloc_id = conv_ref_point_info.belmemex_mloc_id) " &
                        "AND (conv_ref_mlocs.section_id = conv_ref_point_info.belmemex_as_sect_id)) " &
                        "INNER JOIN ref_BelmeMex_meas_loc " &
                        "ON (conv_ref_point_info.belmemex_as_sect_id = ref_BelmeMex_meas_loc.belmemex_as_sect_id) " &
                        "AND (conv_ref_point_info.belmemex_mloc_id = ref_BelmeMex_meas_loc.belmemex_mloc_id)) " &
                        "INNER JOIN [" & mGlobal_sOrigDB & "].[Test Info] ON conv_ref_mlocs.KeyVal = [Test Info].KeyVal " &
                        "WHERE (((conv_ref_point_info.point_type)='1') AND ((conv_ref_point_info.test_type_id)=2) " &
                        "AND (([Test Info].TestDateTime)=#" & CDate(MEventRow("TestDateTime")).ToString("MM/dd/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "#)) " &
                        "ORDER BY conv_ref_point_info.ordering_seq"

            ' Jet reads #...# date literals month first, hence the invariant MM/dd/yyyy HH:mm:ss
            ' format: 5 March 2010 14:07:09 becomes #03/05/2010 14:07:09#. This result is used
            ' only for its row count, which decides whether any point_type 1 location exists for
            ' test type 2.
            Dim MeasLocsadapter As New OleDb.OleDbDataAdapter(strEvent, AccessOleConnection)
            MeasLocsadapter.Fill(MeasLocsDataSet, "MeasLocs")

            'Build all of the necessary insert statements
            sSQL = "select * from meas_event where 0 = 1"
            ' A where 0 = 1 query returns no rows but still creates a table with the target's
            ' columns, so NewRow gives rows with the right fields and the command builders can
            ' derive INSERTs from the same SELECT.
            Dim MELadapter As New SqlDataAdapter(sSQL, _sqlConnection)
            MELDataset = New DataSet

            MELadapter.Fill(MELDataset, "InsMeasEvent")

            sSQL = "select * from mevent_num_data where 0 = 1"
            Dim MELDadapter As New sqlClient.SqlDataAdapter(sSQL, _sqlConnection)
            MELData = New DataSet
            MELDadapter.Fill(MELData, "InsMeasEventData")

            sSQL = "select * from BelmeMex_sp_raw_data where 0 = 1"
            Dim MELSpdadapter As New sqlClient.SqlDataAdapter(sSQL, _sqlConnection)
            Spds = New DataSet
            MELSpdadapter.Fill(Spds, "InsSPTimeData")

            ' When nothing matched, no rows are added and control still reaches Return True with
            ' nothing written.
            If MeasLocsDataSet.Tables(0).Rows.Count > 0 Then
                ' The first result is replaced by the point_type 3 locations for this section and
                ' test type, ordered by ordering_seq. Row 0 is the waveform's location, and rows 0
                ' and 1 are passed to dsInsertException for DARatio and PIIndex exceptions.
                MeasLocsDataSet = New DataSet
                strEvent = "SELECT conv_ref_mlocs.AssetId, conv_ref_mlocs.belmemex_mloc_id, " &
                    "conv_ref_mlocs.meas_loc_id, conv_ref_mlocs.ml_db_site, " &
                    "conv_ref_mlocs.ml_db_id, conv_ref_mlocs.ml_type_code, conv_ref_mlocs.meas_loc_site " &
                    "FROM conv_ref_mlocs INNER JOIN conv_ref_point_info " &
                    "ON (conv_ref_mlocs.section_id = conv_ref_point_info.belmemex_as_sect_id) " &
                    "AND (conv_ref_mlocs.belmemex_mloc_id = conv_ref_point_info.belmemex_mloc_id) " &
                    "WHERE (((conv_ref_mlocs.section_id)= " & MEventRow("belmemex_as_sect_id") & ") " &
                    "AND ((conv_ref_point_info.test_type_id)=" & MEventRow("test_type_id") & ")) " &
                    "AND ((conv_ref_point_info.point_type)='3') " &
                    "order by ordering_seq"

                MeasLocsadapter = New OleDb.OleDbDataAdapter(strEvent, AccessOleConnection)
                MeasLocsadapter.Fill(MeasLocsDataSet, "MeasLocs")

                'NOTE qeither the Original query OR the new one will have the AVgResult
                Dim RepStatsDataSet As New DataSet
                ' Both queries return Point in order, but column 0 is AvgResult in the first and
                ' Result in the second; the clamping loop further down acts on whichever one is
                ' column 0.
                If mglobal_bAvgResult Then 'Only add if present
                    strEvent = "SELECT [PiDa Testdata].AvgResult, [PiDa Testdata].Result, [PiDa Testdata].Point " &
                               "FROM ([" & mGlobal_sOrigDB & "].[Test Info] INNER JOIN conv_ref_Sections " &
                               "ON ([Test Info].[Test Type] = conv_ref_Sections.wv_test_type) AND ([Test Info].MtrSection = conv_ref_Sections.wv_section)) " &
                               "INNER JOIN [" & mGlobal_sOrigDB & "].[PiDa Testdata] ON ([Test Info].TestDateTime = [PiDa Testdata].TestDateTime) " &
                               "AND ([Test Info].KeyVal = [PiDa Testdata].KeyVal) WHERE ((([Test Info].KeyVal)=?) " &
                               "AND (([Test Info].TestDateTime)=#" & CDate(MEventRow("TestDateTime")).ToString("MM/dd/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "#) " &
                               "AND ((conv_ref_Sections.test_type_id)=2)) " &
                               "ORDER BY [PiDa Testdata].Point"
                Else
                    strEvent = "SELECT [PiDa Testdata].Result, [PiDa Testdata].Point " &
                               "FROM ([" & mGlobal_sOrigDB & "].[Test Info] INNER JOIN conv_ref_Sections " &
                               "ON ([Test Info].[Test Type] = conv_ref_Sections.wv_test_type) AND ([Test Info].MtrSection = conv_ref_Sections.wv_section)) " &
                               "INNER JOIN [" & mGlobal_sOrigDB & "].[PiDa Testdata] ON ([Test Info].TestDateTime = [PiDa Testdata].TestDateTime) " &
                               "AND ([Test Info].KeyVal = [PiDa Testdata].KeyVal) WHERE ((([Test Info].KeyVal)=?) " &
                               "AND (([Test Info].TestDateTime)=#" & CDate(MEventRow("TestDateTime")).ToString("MM/dd/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "#) " &
                               "AND ((conv_ref_Sections.test_type_id)=2)) " &
                               "ORDER BY [PiDa Testdata].Point"
                End If

                ' OleDb parameters bind by position, not by name, so this single value fills the
                ' one ? for KeyVal; a Nothing MachineNumber is sent as an empty string.
                Dim RepStats As New OleDb.OleDbDataAdapter(strEvent, AccessOleConnection)
                RepStats.SelectCommand.Parameters.AddWithValue("@KeyVal", If(MachineNumber, ""))
                RepStats.Fill(RepStatsDataSet, "DynData")

                'Calculate values for number of data to be added to the arrays.
                intSqlResultCount = RepStatsDataSet.Tables(0).Rows.Count * 5
                ' intResultCount is the number of points and intSqlResultCount is five times that.
                ' For example, 120 points give 600, which selects -2 for a missing PIIndex and
                ' becomes max_units on the waveform row.
                intResultCount = RepStatsDataSet.Tables(0).Rows.Count

                'STR # 1113 palced everything neede in on dataset and update all of the necessary fields

                strEvent = "SELECT [Test Info].DARatio, [Test Info].PIIndex, [Test Info].Res12," &
                        " [Test Info].Res13, [Test Info].Res23," &
                        " [Test Info].DeviationFactor, ref_belmemex_meas_loc.ml_db_site," &
                        " ref_belmemex_meas_loc.ml_db_id, ref_belmemex_meas_loc.ml_type_code," &
                        " ref_belmemex_meas_loc.belmemex_ml_name, conv_ref_point_info.point_name," &
                        " conv_ref_mlocs.AssetId, [Test Info].[Test Type], [Test Info].Voltage," &
                        " [Test Info].[Tester ID], conv_ref_mlocs.meas_loc_site," &
                        " conv_ref_mlocs.meas_loc_id, conv_ref_point_info.eu_db_site," &
                        " conv_ref_point_info.eu_db_id, conv_ref_point_info.eu_type_code," &
                        " conv_ref_point_info.belmemex_mloc_id," &
                        " conv_ref_point_info.belmemex_as_sect_id" &
                        " FROM conv_ref_mlocs INNER JOIN" &
                        " ((([" & mGlobal_sOrigDB & "].[Test Info] INNER JOIN conv_ref_Sections" &
                        " ON ([Test Info].MtrSection = conv_ref_Sections.wv_section) AND" &
                        " ([Test Info].[Test Type] = conv_ref_Sections.wv_test_type))" &
                        " INNER JOIN conv_ref_point_info ON" &
                        " (conv_ref_Sections.belmemex_as_sect_id = conv_ref_point_info.belmemex_as_sect_id) AND" &
                        " (conv_ref_Sections.test_type_id = conv_ref_point_info.test_type_id))" &
                        " INNER JOIN ref_belmemex_meas_loc ON" &
                        " (conv_ref_point_info.belmemex_as_sect_id = ref_belmemex_meas_loc.belmemex_as_sect_id) AND" &
                        " (conv_ref_point_info.belmemex_mloc_id = ref_belmemex_meas_loc.belmemex_mloc_id)) ON" &
                        " (conv_ref_mlocs.section_id = ref_belmemex_meas_loc.belmemex_as_sect_id) AND" &
                        " (conv_ref_mlocs.belmemex_mloc_id = ref_belmemex_meas_loc.belmemex_mloc_id)" &
                        " WHERE ((([Test Info].KeyVal)=?) AND" &
                        " (([Test Info].TestDateTime)=#" & CDate(MEventRow("TestDateTime")).ToString("MM/dd/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "#)" &
                        " AND ((conv_ref_point_info.point_type)='1') AND" &
                        " ((conv_ref_mlocs.AssetId)=?))" &
                        " ORDER BY ref_belmemex_meas_loc.belmemex_ml_name"

                ' The two ? markers are filled in the order the values are added: KeyVal, then
                ' AssetId. Rows come back ordered by belmemex_ml_name, and because the loop below
                ' links each row's position to a column, this order decides which value each
                ' location receives.
                Dim MEDS As New OleDb.OleDbDataAdapter(strEvent, AccessOleConnection)
                MEDS.SelectCommand.Parameters.AddWithValue("@KeyVal", If(MachineNumber, ""))
                MEDS.SelectCommand.Parameters.AddWithValue("@AssetId", If(AssetUUId, ""))
                MEDS.Fill(myDataSet, "MeasEventData")


                ' Only row 0 is checked, and an empty result makes Rows.Item(0) throw, so the
                ' catch returns False. A missing PIIndex becomes -2 on every row when there are
                ' exactly 120 points (600 / 5), and -1 otherwise.
                If IsDBNull(myDataSet.Tables("MeasEventData").Rows.Item(0).Item("PIIndex")) Then
                    For Each dRow As DataRow In myDataSet.Tables("MeasEventData").Rows
                        If intSqlResultCount = 600 Then
                            dRow("PIIndex") = -2
                        Else
                            dRow("PIIndex") = -1
                        End If
                    Next
                End If

                'Determine the tech type for this entry
                If IsDBNull(myDataSet.Tables(0).Rows(0).Item("Tester ID")) Then
                    ' 3500 V or more counts as high voltage. Below that, with no Tester ID,
                    ' it is low voltage.
                    If myDataSet.Tables(0).Rows(0).Item("Voltage") > 3500 Or myDataSet.Tables(0).Rows(0).Item("Voltage") = 3500 Then
                        ' The cut-off is the last second of 30 November 2001, so a test at 1
                        ' December 2001 00:00:00 gets 4 and one a second earlier gets 3.
                        If MEventRow("TestDateTime") > #11/30/2001 11:59:59 PM# Then ' digital hv
                            iTestTech = 4
                        Else
                            iTestTech = 3 'unknown hv
                        End If
                    Else
                        iTestTech = 1 'lv
                    End If
                ElseIf myDataSet.Tables(0).Rows(0).Item("Tester ID") Like "*HV" Then
                    ' Like with a leading * matches any Tester ID ending in HV, and such tests
                    ' count as high voltage whatever the Voltage column holds.
                    If MEventRow("TestDateTime") > #11/30/2001 11:59:59 PM# Then ' digital hv
                        iTestTech = 4
                    Else
                        iTestTech = 3 'unknown hv
                    End If
                Else
                    ' Any other non-empty Tester ID gives 1, even when Voltage is 3500 or more.
                    iTestTech = 1 'lv
                End If

                iResultCount = 0
                ' iResultCount is the row's position and, for later rows, also the column read as
                ' data: DARatio is column 0, PIIndex 1, Res12 2, Res13 3, Res23 4 and
                ' DeviationFactor 5. So the third row (index 2) stores Res12 and the sixth (index
                ' 5) stores DeviationFactor.
                For Each dRow1 As DataRow In myDataSet.Tables(0).Rows
                    ' When there are fewer than 120 points, row 1 goes to dsInsertException with
                    ' code 1 and MeasLocsDataSet row 1, before its PIIndex is looked at.
                    If iResultCount = 1 And (intResultCount < 120) Then
                        dADataRow = MeasLocsDataSet.Tables(0).Rows(iResultCount)
                        Call dsInsertException(dRow1, dADataRow, MELDataset, iTestTech, iTestType, AccessOleConnection, (gmtTestDate), (gmtNow), _
                                                AssetOrgSite, AssetUUId, 1, dRow1("Meas_Loc_Site"), dRow1("Meas_Loc_Id"), _
                                                MELData, ifilenum, 0)
                    ElseIf (iResultCount = 0 Or iResultCount = 1) And _
                    (dRow1(iResultCount) = -1 Or dRow1(iResultCount) = -2) Then
                        ' The code is chosen from row 0's column at this index: -1 passes code 1
                        ' and -2 passes code 2, each together with the point_type 3 location at
                        ' the same index.
                        If myDataSet.Tables(0).Rows(0).Item(iResultCount) = -1 Then    'DARatio
                            'OVL on Primary
                            dADataRow = MeasLocsDataSet.Tables(0).Rows(iResultCount)
                            Call dsInsertException(dRow1, dADataRow, MELDataset, iTestTech, iTestType, AccessOleConnection, (gmtTestDate), (gmtNow), _
                                                    AssetOrgSite, AssetUUId, 1, dRow1("Meas_Loc_Site"), dRow1("Meas_Loc_Id"), _
                                                    MELData, ifilenum, 0)
                        ElseIf myDataSet.Tables(0).Rows(0).Item(iResultCount) = -2 Then  'PIIndex
                            'OVL on Secondary
                            dADataRow = MeasLocsDataSet.Tables(0).Rows(iResultCount)
                            Call dsInsertException(dRow1, dADataRow, MELDataset, iTestTech, iTestType, AccessOleConnection, (gmtTestDate), (gmtNow), _
                                                    AssetOrgSite, AssetUUId, 2, dRow1("Meas_Loc_Site"), dRow1("Meas_Loc_Id"), _
                                                    MELData, ifilenum, 0)
                        End If
                    Else
                        'Moving DR source code for dealign with event similar
                        If (iResultCount = 0 And dRow1("DARatio") <> -1 And dRow1("DARatio") <> -2) Or
                                (iResultCount = 1 And dRow1("PIIndex") <> -1 And dRow1("PIIndex") <> -2) Or
                                iResultCount > 1 Then
                            ' A normal value gets a meas_event row plus a mevent_num_data row with
                            ' the same Meas_Loc_Site, Meas_Loc_Id and gmt_event. Both go into the
                            ' same transaction, and the event rows are inserted first.
                            Dim myrow4 As DataRow
                            myrow4 = MELDataset.Tables(0).NewRow()
                            myrow4("Meas_Loc_Site") = dRow1("Meas_Loc_Site")
                            myrow4("Meas_Loc_Id") = dRow1("Meas_Loc_Id")
                            myrow4("gmt_event") = gmtTestDate
                            myrow4("ml_db_site") = dRow1("ml_db_site")
                            myrow4("ml_db_id") = dRow1("ml_db_id")
                            myrow4("ml_type_code") = dRow1("ml_type_code")
                            myrow4("gmt_last_updated") = gmtNow
                            myrow4("last_upd_db_site") = mGlobal_iSiteCode
                            myrow4("last_upd_db_id") = mGlobal_iDbId
                            myrow4("rstat_type_code") = 1
                            MELDataset.Tables(0).Rows.Add(myrow4)


                            Dim myrow5 As DataRow
                            myrow5 = MELData.Tables(0).NewRow()
                            myrow5("Meas_Loc_Site") = dRow1("Meas_Loc_Site")
                            myrow5("Meas_Loc_Id") = dRow1("Meas_Loc_Id")
                            myrow5("gmt_event") = gmtTestDate
                            myrow5("gmt_event") = gmtTestDate
                            myrow5("eu_db_site") = dRow1("eu_db_site")
                            myrow5("eu_db_id") = dRow1("eu_db_id")
                            myrow5("eu_type_code") = dRow1("eu_type_code")
                            myrow5("lc_status") = 0
                            If iResultCount = 0 Then
                                myrow5("data_value") = dRow1("DARatio")
                            ElseIf iResultCount = 1 Then
                                myrow5("data_value") = dRow1("PIIndex")
                            Else
                                myrow5("data_value") = dRow1(iResultCount)
                            End If
                            myrow5("gmt_last_updated") = gmtNow
                            myrow5("last_upd_db_site") = mGlobal_iSiteCode
                            myrow5("last_upd_db_id") = mGlobal_iDbId
                            myrow5("rstat_type_code") = 1
                            myrow5("lc_belmemex_class_type_id") = 1
                            ' The tech type found above is stored on each numeric row; lc_status 0
                            ' and class type 1 are the same for every row.
                            myrow5("lc_belmemex_tech_type_id") = iTestTech
                            MELData.Tables(0).Rows.Add(myrow5)
                        End If 'End moved code
                    End If

                    ' The index moves on for every row, including those sent to dsInsertException,
                    ' which keeps row positions matched to columns.
                    iResultCount = iResultCount + 1
                Next
                iResultCount = iResultCount + 1


                'Changed here to convert values below -2 to 3500. 12/10/2013
                '*******************************

                For Each IterRowRP As DataRow In RepStatsDataSet.Tables(0).Rows
                    ' In column 0 (AvgResult or Result), any value below -2 is stored as 3500
                    ' before encoding: -5 becomes 3500, while -1 and -2 are kept.
                    If IterRowRP.Item(0) < -2 Then '6/11/2015
                        IterRowRP.Item(0) = 3500
                    End If
                Next
                '********************************

                'Raw to Base64Binary
                Dim RepStatsByteArray(0) As Object
                ' Raw2Base64 receives the point table and the one-element array, and element 0 of
                ' that array is then stored as the waveform's raw_data.
                basRaw2Base64.Raw2Base64(RepStatsDataSet, RepStatsByteArray, False, False)

                'add Sp records for time domain waveform and spectrum.
                Dim dAssetSPRow As DataRow
                Dim dADataRowSP As DataRow
                ' One more meas_event row is added for the point_type 3 location in
                ' MeasLocsDataSet row 0; the waveform row uses the same location and gmtTestDate.
                ' If no such location exists, Rows.Item(0) throws before anything is written and
                ' False is returned.
                dAssetSPRow = MELDataset.Tables(0).NewRow
                dADataRowSP = Spds.Tables(0).NewRow

                dAssetSPRow("Meas_Loc_Site") = MeasLocsDataSet.Tables(0).Rows.Item(0).Item("Meas_Loc_Site")
                dAssetSPRow("Meas_Loc_Id") = MeasLocsDataSet.Tables(0).Rows.Item(0).Item("Meas_Loc_Id")
                dAssetSPRow("gmt_event") = gmtTestDate
                dAssetSPRow("ml_db_site") = MeasLocsDataSet.Tables(0).Rows.Item(0).Item("ml_db_site")
                dAssetSPRow("ml_db_id") = MeasLocsDataSet.Tables(0).Rows.Item(0).Item("ml_db_id")
                dAssetSPRow("ml_type_code") = MeasLocsDataSet.Tables(0).Rows.Item(0).Item("ml_type_code")
                dAssetSPRow("gmt_last_updated") = gmtNow
                dAssetSPRow("last_upd_db_site") = mGlobal_iSiteCode
                dAssetSPRow("last_upd_db_id") = mGlobal_iDbId
                dAssetSPRow("rstat_type_code") = 1
                MELDataset.Tables(0).Rows.Add(dAssetSPRow)

                dADataRowSP("Meas_Loc_Site") = MeasLocsDataSet.Tables(0).Rows.Item(0).Item("Meas_Loc_Site")
                dADataRowSP("Meas_Loc_Id") = MeasLocsDataSet.Tables(0).Rows.Item(0).Item("Meas_Loc_Id")
                dADataRowSP("gmt_event") = gmtTestDate
                dADataRowSP("ordering_seq") = 1 'since wfm goes first, it will be 1
                dADataRowSP("eu_db_site") = "0000000000000000"
                dADataRowSP("eu_db_id") = 0
                dADataRowSP("eu_type_code") = 192 'wfm 
                ' With 120 points, number_of_samples is 120 and max_units is 600, while off_units
                ' stays fixed at 5.
                dADataRowSP("number_of_samples") = intResultCount
                dADataRowSP("x_eu_db_site") = "0000000000000000"
                dADataRowSP("x_eu_db_id") = 0
                dADataRowSP("x_eu_type_code") = 30  'Time
                dADataRowSP("off_units") = 5
                dADataRowSP("max_units") = intSqlResultCount 'CR # 11 05/17/2012
                byteArray = RepStatsByteArray(0)
                dADataRowSP("raw_data") = byteArray
                dADataRowSP("gmt_last_updated") = gmtNow
                dADataRowSP("last_upd_db_site") = mGlobal_iSiteCode
                dADataRowSP("last_upd_db_id") = mGlobal_iDbId
                dADataRowSP("rstat_type_code") = 1
                Spds.Tables(0).Rows.Add(dADataRowSP)

                ' Each builder is created from the adapter whose SELECT defined its table, so the
                ' INSERT columns match the rows built above.
                Dim MELS As New SqlClient.SqlCommandBuilder(MELadapter)
                Dim MELDS As New SqlClient.SqlCommandBuilder(MELDadapter)
                Dim MELSS As New SqlClient.SqlCommandBuilder(MELSpdadapter)
                ' Event rows are written before the data and waveform rows that share their keys.
                ' One transaction spans the three updates, so if a later one fails none of the rows
                ' stay written and the function returns False.
                UpdateInOneTransaction(MELS, MELDataset, "InsMeasEvent", MELDS, MELData, "InsMeasEventData", MELSS, Spds, "InsSPTimeData")
                ' These disposals run only after a successful update; if the update throws,
                ' control jumps to the catch and skips them and the later disposals.
                MELS.Dispose()
                MELDS.Dispose()
                MELSS.Dispose()

                'Add an event.
                Call InsertBelmemexTestEvent(AccessOleConnection, mGlobal_iSiteCode, _
                    AssetUUId, MachineNumber, ifilenum, _
                                         MEventRow("TestDateTime"), True, _
                                         MEventRow("belmemex_as_sect_id"), _
                                         2, intSqlResultCount, 1)

                ' The progress text is set again after InsertBelmemexTestEvent, whose return value
                ' is not checked here.
                _progressFormInstance.lblProgress.Text = "Inserting PI Test" ' 8/13/15

                Application.DoEvents()

                ' Fresh empty datasets replace the used ones on this path; the three SQL datasets
                ' and adapters are disposed below on both branches.
                MeasLocsDataSet = New DataSet
                DADataSet = New DataSet
            Else
                MeasLocsDataSet = New DataSet
            End If

            ' These disposals run on both paths through the If, but not when an exception jumps to
            ' the catch.
            MELDataset.Dispose()
            MELadapter.Dispose()
            MELData.Dispose()
            MELDadapter.Dispose()
            Spds.Dispose()
            MELSpdadapter.Dispose()

            Application.DoEvents()

            ' True is returned both when rows were written and when the first query matched
            ' nothing.
            Return True
        Catch ex As Exception
            ' Assigning to the function name sets the return value, so with no Return after it the
            ' caller gets False.
            InsertPITest = False
            ' Inside a Catch, Err reflects the caught exception, so Description, Number and Source
            ' describe ex. The machine number and test time are logged so the failed test can be
            ' found, and PrintLine needs ifilenum to be an open file.
            PrintLine(ifilenum, Now & vbCrLf & "Error Occurred In Function InsertPITest: " & Err.Description & vbCrLf & "Number: " & _
                      Err.Number & vbCrLf & "Source: " & Err.Source & vbCrLf & "Machine #: " & MachineNumber & vbCrLf & "test DateTime: " _
                      & MEventRow("TestDateTime") & vbCrLf)
        End Try
    End Function

    ''' <summary>
    ''' Writes one test's new rows in one transaction. steps are (SqlCommandBuilder, DataSet, table
    ''' name) in the order written, so if a later Update fails none of the earlier rows stay.
    ''' </summary>
    Private Sub UpdateInOneTransaction(ByVal ParamArray steps() As Object)
        ' The INSERT commands are built first: building reads the table's schema outside the
        ' transaction.
        For i As Integer = 0 To steps.Length - 1 Step 3
            ' Assigning GetInsertCommand to the adapter fixes the command object, so the
            ' Transaction set later is on the same command that Update runs.
            CType(steps(i), SqlCommandBuilder).DataAdapter.InsertCommand = CType(steps(i), SqlCommandBuilder).GetInsertCommand()
        Next
        ' The connection is taken from the first builder only, so every step must use this same
        ' connection, since a transaction covers only commands on it; in InsertPITest all three
        ' adapters use _sqlConnection.
        Dim sqlConn As SqlConnection = CType(steps(0), SqlCommandBuilder).DataAdapter.SelectCommand.Connection
        ' The connection is opened only if it was closed, and the Finally closes it only in that
        ' case, so a connection the caller left open stays open.
        Dim bOpenedHere As Boolean = (sqlConn.State = ConnectionState.Closed)
        If bOpenedHere Then sqlConn.Open()
        Try
            ' If any Update throws, Commit is never reached and End Using disposes the uncommitted
            ' transaction, which rolls it back; the exception then passes to the caller.
            Using sqlTrans As SqlTransaction = sqlConn.BeginTransaction()
                For i As Integer = 0 To steps.Length - 1 Step 3
                    ' SqlClient will not run a command on a connection with a pending transaction
                    ' unless that command's Transaction is set to it.
                    CType(steps(i), SqlCommandBuilder).DataAdapter.InsertCommand.Transaction = sqlTrans
                    ' steps(i), steps(i + 1) and steps(i + 2) are the builder, dataset and table
                    ' name, so with nine arguments i takes 0, 3 and 6. Update inserts that table's
                    ' Added rows.
                    CType(steps(i), SqlCommandBuilder).DataAdapter.Update(CType(steps(i + 1), DataSet), CStr(steps(i + 2)))
                Next
                ' Commit makes the rows of all three tables permanent at once.
                sqlTrans.Commit()
            End Using
        Finally
            If bOpenedHere Then sqlConn.Close()
        End Try
    End Sub

End Class
