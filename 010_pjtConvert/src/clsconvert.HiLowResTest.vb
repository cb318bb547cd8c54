' Converts one rotor test from the Access source into the SQL Server measurement tables in two
' phases that share the meas_event dataset and adapter. First it reads the point_type '1' points
' for test type 14, builds a one-row SELECT of those point columns from TBL_CURRENT_DATA, and
' pairs each column by position with a measurement location to add meas_event and mevent_num_data
' rows, which are written through UpdateInOneTransaction. Second, only when the raw blob has
' length 98304, it passes the dynamic data to Raw2Base64, adds meas_event and BelmeMex_sp_raw_data
' rows for the point_type '3' locations, writes them the same way and records the test event with
' InsertBelmemexTestEvent. Both phases stamp every row with the same GMT event and load strings.
' Any exception ends the work, returns False and logs to the already open file ifilenum.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports Util

Partial Public Class clsconvert


       ''' <summary>
       ''' Converts one rotor test (MEventRow) into meas_event, mevent_num_data and
       ''' BelmeMex_sp_raw_data rows, then records the test event. It returns True on success; on
       ''' any exception it returns False and writes the error to file number ifilenum, which must
       ''' already be open for output.
       ''' </summary>
       Public Function InsertHiLowResTest(ByRef AccessOleConnection As OleDbConnection, ByRef MeasLocSite As String, ByVal MeasLocId As Integer, ByRef AssetOrgSite As String, ByRef AssetUUId As String, ByRef MachineNumber As String, ByRef AssetType As Short, ByVal ifilenum As Short,
                                          ByRef MEventRow As DataRow) As Boolean

           ' Test time converted to GMT and formatted. Every row this call adds carries it as
           ' gmt_event, which ties the meas_event, mevent_num_data and raw-data rows of one test
           ' together.
           Dim sGMTEvent As String = ""
           ' Load time stamp, taken once so that every row written by this call gets the same
           ' gmt_last_updated.
           Dim sGMTLoad As String = ""
           ' Left undimensioned here and sized by ReDim in the raw-data phase to one or three
           ' elements, depending on the section id.
           Dim vscalars() As Object
           ' Index for the raw-data loops. It also sets ordering_seq as ipos + 1 for sections
           ' other than 12.
           Dim ipos As Short

           Dim sCurrPhaseA As Double
           Dim sCurrPhaseB As Double
           Dim sql As String
           Dim sqlOle As String

           ' Reused for two queries. It first holds the point names, and is then replaced by the
           ' single row of point values whose column order drives the pairing loop.
           Dim dsScalarData As New DataSet
           Dim dsDynData As New DataSet
           Dim dsMeasEventData As New DataSet
           ' Filled with the point_type '1' locations and later, after a reset, with the
           ' point_type '3' locations that the raw-data loops index by position.
           Dim dsMeasurementLocs As New DataSet

           ' Updates the progress label. DoEvents lets the form repaint before the long database
           ' work blocks the UI thread.
           _progressFormInstance.lblProgress.Text = "Inserting Rotor Evaluation Test"
           Application.DoEvents()

           Try
               ' Taken before any conversion, so the load stamp is the same for the scalar phase
               ' and the raw phase.
               sGMTLoad = clsUtil.GetNowGMT()

               sGMTEvent = clsUtil.ConvertToGMT(MEventRow.Item("TestDateTime"))

               ' Normalizes the converted time with FormatDate. The resulting string is what goes
               ' into every gmt_event column below.
               sGMTEvent = clsUtil.FormatDate(sGMTEvent, 14)
               Dim belmemexMeasLocDa As SqlDataAdapter
               Dim belmemexMeasLocDs As DataSet
               ' The condition 0 = 1 matches no rows, so Fill loads only the meas_event column
               ' schema into an empty table. New rows are added to that table, and a command
               ' builder later generates the INSERT from this SELECT.
               sql = "select * from meas_event where 0 = 1"
               belmemexMeasLocDa = New SqlDataAdapter(sql, _sqlConnection)
               belmemexMeasLocDs = New DataSet
               belmemexMeasLocDa.Fill(belmemexMeasLocDs, "InsMeasEvent")

               Dim belmemexRawDataDa As SqlDataAdapter
               Dim belmemexRawDataDs As DataSet
               ' Same schema-only load for the raw-data table. It is used only if the blob-length
               ' check further down passes.
               sql = "select * from BelmeMex_sp_raw_data where 0 = 1"
               belmemexRawDataDa = New SqlDataAdapter(sql, _sqlConnection)
               belmemexRawDataDs = New DataSet
               belmemexRawDataDa.Fill(belmemexRawDataDs, "InsSPRawData")

               Dim belmemexDynMeasDa As SqlDataAdapter
               Dim belmemexDynMeasDs As DataSet
               ' Same schema-only load for mevent_num_data, which receives one row per scalar
               ' point.
               sql = "select * from mevent_num_data where 0 = 1"
               belmemexDynMeasDa = New SqlDataAdapter(sql, _sqlConnection)
               belmemexDynMeasDs = New DataSet
               belmemexDynMeasDa.Fill(belmemexDynMeasDs, "InsMeasEventData")
               '*******************************************************************

               '*******************************************************************
               'Get Meas Locations for this asset
               '*******************************************************************

               sql = "SELECT conv_ref_mlocs.AssetId, conv_ref_mlocs.belmemex_mloc_id, conv_ref_mlocs.meas_loc_id, conv_ref_mlocs.ml_db_site, " &
                   "conv_ref_mlocs.ml_db_id, conv_ref_mlocs.ml_type_code, conv_ref_mlocs.meas_loc_site, [Test Info].TestDateTime, " &
                   "conv_ref_point_info.belmemex_as_sect_id " &
                   "FROM (conv_ref_mlocs INNER JOIN conv_ref_point_info ON (conv_ref_mlocs.belmemex_mloc_id = conv_ref_point_info.belmemex_mloc_id) AND (conv_ref_mlocs.section_id = conv_ref_point_info.belmemex_as_sect_id)) INNER JOIN [" & mGlobal_sOrigDB & "].[Test Info] ON conv_ref_mlocs.KeyVal = [Test Info].KeyVal " &
                   "WHERE (((conv_ref_point_info.point_type)='1') AND ((conv_ref_point_info.test_type_id)=14) AND (([Test Info].TestDateTime)=?)) ORDER BY conv_ref_point_info.ordering_seq"
               ' OleDb binds "?" placeholders by position, not by name. The single date parameter
               ' added next supplies the TestDateTime filter. The bracketed mGlobal_sOrigDB prefix
               ' makes the Access engine read Test Info from that other database.
               Dim daMeasurementLocs As OleDbDataAdapter = New OleDbDataAdapter(sql, AccessOleConnection)
               ' CDate turns the row's TestDateTime into a date so that the comparison against
               ' [Test Info].TestDateTime is done on dates rather than on text.
               daMeasurementLocs.SelectCommand.Parameters.Add("?", OleDbType.Date).Value = CDate(MEventRow("TestDateTime"))
               daMeasurementLocs.Fill(dsMeasurementLocs, "MeasLocs")

               '***************************************************************
               '*Insert into meas_Event Table
               '*****************************************************************

               sGMTEvent = clsUtil.ConvertToGMT(MEventRow.Item("TestDateTime"))
               sGMTEvent = clsUtil.FormatDate(sGMTEvent, 14)

               ' Only the row count of this query is used, as a gate. When no point_type '1'
               ' location matches this test time, no scalar rows are added, and the first update
               ' below runs with empty tables.
               If dsMeasurementLocs.Tables(0).Rows.Count > 0 Then

                   sql = "SELECT conv_ref_point_info.point_name From conv_ref_point_info " &
                         "WHERE (((conv_ref_point_info.test_type_id)=14) AND ((conv_ref_point_info.belmemex_as_sect_id)=" &
                         "?) AND ((conv_ref_point_info.point_type)='1')) " &
                         "ORDER BY conv_ref_point_info.ordering_seq"
                   daMeasurementLocs = New OleDbDataAdapter(sql, AccessOleConnection)
                   ' Restricts the point list to this test's section. The ORDER BY ordering_seq
                   ' fixes the column order that the pairing loop relies on.
                   daMeasurementLocs.SelectCommand.Parameters.AddWithValue("?", MEventRow("belmemex_as_sect_id"))
                   daMeasurementLocs.Fill(dsScalarData, "ScalarData")

                   ' Builds a column list from the point names. For example, points A and B give
                   ' "Select A, B, " before the trim.
                   sql = "Select "
                   For Each row As DataRow In dsScalarData.Tables(0).Rows
                       '---------------------------------------------------------------
                       'Use Parens as in Meas_Event_Data the disabled measurements are
                       'not inserted, thus the count in this loop would be off
                       '---------------------------------------------------------------
                       sql = sql & row.Item("point_name") & ", "
                   Next
                   ' Left(..., Len - 2) removes the final ", ", so "Select A, B, " becomes "Select
                   ' A, B" before the FROM clause is added. The trim assumes at least one point
                   ' name was appended.
                   sql = Left(sql, Len(sql) - 2) & " " & "from [" & mGlobal_sOrigDB & "].TBL_CURRENT_DATA WHERE TXT_KEY_VAL =? AND DAT_DATE_TIME=?"

                   ' A fresh DataSet keeps the point-value table at Tables(0). Otherwise the
                   ' point-name table filled above would stay first.
                   dsScalarData = New DataSet
                   daMeasurementLocs = New OleDbDataAdapter(sql, AccessOleConnection)
                   ' The parameters must be added in the order TXT_KEY_VAL, then DAT_DATE_TIME,
                   ' because OleDb matches them to the "?" marks by position.
                   daMeasurementLocs.SelectCommand.Parameters.AddWithValue("?", MachineNumber)
                   daMeasurementLocs.SelectCommand.Parameters.Add("?", OleDbType.Date).Value = CDate(MEventRow("TestDateTime"))
                   ' The pairing loop reads only Rows(0). If no row matches the machine and time,
                   ' that read throws and the function returns False through the Catch.
                   daMeasurementLocs.Fill(dsScalarData, "ScalarData")


                   '*******************************************************************
                   '*Get Meas Events
                   '*******************************************************************
                   sql = "SELECT ref_belmemex_meas_loc.belmemex_mloc_id,ref_belmemex_meas_loc.eu_db_site, " &
                           "ref_belmemex_meas_loc.eu_db_id, ref_belmemex_meas_loc.eu_type_code, " &
                           "ref_belmemex_meas_loc.ml_db_site, ref_belmemex_meas_loc.ml_db_id, ref_belmemex_meas_loc.ml_type_code, " &
                           "conv_ref_mlocs.meas_loc_id, conv_ref_mlocs.meas_loc_site " &
                           "FROM (ref_belmemex_meas_loc INNER JOIN conv_ref_mlocs ON (ref_belmemex_meas_loc.belmemex_mloc_id = conv_ref_mlocs.belmemex_mloc_id) AND (ref_belmemex_meas_loc.belmemex_as_sect_id = conv_ref_mlocs.section_id) AND (ref_belmemex_meas_loc.ml_db_site = conv_ref_mlocs.ml_db_site) AND (ref_belmemex_meas_loc.ml_db_id = conv_ref_mlocs.ml_db_id) AND (ref_belmemex_meas_loc.ml_type_code = conv_ref_mlocs.ml_type_code)) INNER JOIN conv_ref_point_info ON (ref_belmemex_meas_loc.belmemex_as_sect_id = conv_ref_point_info.belmemex_as_sect_id) AND (ref_belmemex_meas_loc.belmemex_mloc_id = conv_ref_point_info.belmemex_mloc_id) " &
                           "WHERE (((conv_ref_point_info.test_type_id)=14) AND ((conv_ref_point_info.point_type)='1') AND ((conv_ref_mlocs.AssetId)=?))" &
                           " ORDER BY conv_ref_point_info.ordering_seq"

                   ' These locations are selected by AssetUUId while the scalar columns came from
                   ' belmemex_as_sect_id. Both must yield the same points in the same ordering_seq
                   ' order.
                   Dim da2 As OleDbDataAdapter = New OleDbDataAdapter(sql, AccessOleConnection)
                   ' Selects locations by AssetUUId rather than by section id, in the same
                   ' ordering_seq order as the scalar columns.
                   da2.SelectCommand.Parameters.AddWithValue("?", AssetUUId)
                   da2.Fill(dsMeasEventData, "MeasEventData")

                   ' Column index into the scalar row. It advances once per location row, so
                   ' location n is paired with column n. For example, the third location takes the
                   ' third point's value.
                   Dim ctr As Short = 0
                   ' A column named SGL_CURRENT_XFMR adds neither a meas_event nor a data row, but
                   ' ctr still advances past it, so the locations after it stay aligned with their
                   ' columns.
                   For Each row As DataRow In dsMeasEventData.Tables(0).Rows
                       '*******************************************************************
                       'Insert into Meas_Event Table
                       '*******************************************************************

                       If (dsScalarData.Tables(0).Columns(ctr).ColumnName <> "SGL_CURRENT_XFMR") Then

                           Dim row1 As DataRow
                           ' One meas_event row per paired location, keyed by that location's site
                           ' and id plus the shared gmt_event.
                           row1 = belmemexMeasLocDs.Tables(0).NewRow
                           row1.Item("Meas_Loc_Site") = row.Item("Meas_Loc_Site")
                           row1.Item("Meas_Loc_Id") = row.Item("Meas_Loc_Id")
                           row1.Item("gmt_event") = sGMTEvent
                           row1.Item("ml_db_site") = row.Item("ml_db_site")
                           row1.Item("ml_db_id") = row.Item("ml_db_id")
                           row1.Item("ml_type_code") = row.Item("ml_type_code")
                           row1.Item("gmt_last_updated") = sGMTLoad
                           ' The site code and database id come from module-level globals, so rows
                           ' from every test carry the same last-updated origin.
                           row1.Item("last_upd_db_site") = mGlobal_iSiteCode
                           row1.Item("last_upd_db_id") = mGlobal_iDbId
                           row1.Item("rstat_type_code") = 1
                           belmemexMeasLocDs.Tables(0).Rows.Add(row1)


                           '     *******************************************************************
                           '     'Insert into Dyn Meas Data
                           '     *******************************************************************

                           Select Case dsScalarData.Tables(0).Columns(ctr).ColumnName

                               ' The DBL_PER_FLA value is stored unchanged. Option Strict Off lets
                               ' the Object cell convert implicitly to Double; a DBNull cell would
                               ' throw and end the call with False.
                               Case "DBL_PER_FLA"
                                   sCurrPhaseA = dsScalarData.Tables(0).Rows(0).Item(ctr)

                                   Dim row4 As DataRow
                                   ' The eu_* columns come from the ref_belmemex_meas_loc side of
                                   ' the location join. The other columns mirror the meas_event
                                   ' row just added.
                                   row4 = belmemexDynMeasDs.Tables(0).NewRow
                                   row4.Item("Meas_Loc_Site") = row.Item("Meas_Loc_Site")
                                   row4.Item("Meas_Loc_Id") = row.Item("Meas_Loc_Id")
                                   row4.Item("gmt_event") = sGMTEvent
                                   row4.Item("eu_db_site") = row.Item("eu_db_site")
                                   row4.Item("eu_db_id") = row.Item("eu_db_id")
                                   row4.Item("eu_type_code") = row.Item("eu_type_code")
                                   row4.Item("lc_status") = 0
                                   row4.Item("data_value") = sCurrPhaseA
                                   row4.Item("gmt_last_updated") = sGMTLoad
                                   row4.Item("last_upd_db_site") = mGlobal_iSiteCode
                                   row4.Item("last_upd_db_id") = mGlobal_iDbId
                                   row4.Item("rstat_type_code") = 1
                                   row4.Item("lc_belmemex_class_type_id") = 2
                                   row4.Item("lc_belmemex_tech_type_id") = 2
                                   belmemexDynMeasDs.Tables(0).Rows.Add(row4)
                               ' The three speed-amplitude columns share one branch, and each
                               ' stores the negated value.
                               Case "SGL_SPEED_AMP_A", "SGL_SPEED_AMP_B", "SGL_SPEED_AMP_C"
                                   'CHANGE 2/7: NEGATE THE LCANGLE
                                   sCurrPhaseB = dsScalarData.Tables(0).Rows(0).Item(ctr) * -1

                                   Dim row5 As DataRow
                                   row5 = belmemexDynMeasDs.Tables(0).NewRow
                                   row5.Item("Meas_Loc_Site") = row.Item("Meas_Loc_Site")
                                   row5.Item("Meas_Loc_Id") = row.Item("Meas_Loc_Id")
                                   row5.Item("gmt_event") = sGMTEvent
                                   row5.Item("eu_db_site") = row.Item("eu_db_site")
                                   row5.Item("eu_db_id") = row.Item("eu_db_id")
                                   row5.Item("eu_type_code") = row.Item("eu_type_code")
                                   row5.Item("lc_status") = 0
                                   ' The stored value is the negated one computed above, not the
                                   ' raw cell.
                                   row5.Item("data_value") = sCurrPhaseB
                                   row5.Item("gmt_last_updated") = sGMTLoad
                                   row5.Item("last_upd_db_site") = mGlobal_iSiteCode
                                   row5.Item("last_upd_db_id") = mGlobal_iDbId
                                   row5.Item("rstat_type_code") = 1
                                   row5.Item("lc_belmemex_class_type_id") = 2
                                   row5.Item("lc_belmemex_tech_type_id") = 2
                                   belmemexDynMeasDs.Tables(0).Rows.Add(row5)
                               ' Every other point column is copied as is from the single scalar
                               ' row.
                               Case Else
                                   Dim row6 As DataRow
                                   row6 = belmemexDynMeasDs.Tables(0).NewRow
                                   row6.Item("Meas_Loc_Site") = row.Item("Meas_Loc_Site")
                                   row6.Item("Meas_Loc_Id") = row.Item("Meas_Loc_Id")
                                   row6.Item("gmt_event") = sGMTEvent
                                   row6.Item("eu_db_site") = row.Item("eu_db_site")
                                   row6.Item("eu_db_id") = row.Item("eu_db_id")
                                   row6.Item("eu_type_code") = row.Item("eu_type_code")
                                   row6.Item("lc_status") = 0
                                   ' Assigns the cell Object directly, so its source type carries
                                   ' through to the DataRow without the explicit conversion the
                                   ' other branches make.
                                   row6.Item("data_value") = dsScalarData.Tables(0).Rows(0).Item(ctr)
                                   row6.Item("gmt_last_updated") = sGMTLoad
                                   row6.Item("last_upd_db_site") = mGlobal_iSiteCode
                                   row6.Item("last_upd_db_id") = mGlobal_iDbId
                                   row6.Item("rstat_type_code") = 1
                                   row6.Item("lc_belmemex_class_type_id") = 2
                                   row6.Item("lc_belmemex_tech_type_id") = 2
                                   belmemexDynMeasDs.Tables(0).Rows.Add(row6)
                           End Select
                       End If
                       ' Advanced outside the If so that skipped columns still consume their
                       ' position.
                       ctr = ctr + 1
                   Next
                   'reinitialize datasets for next machine
                   dsScalarData = New DataSet
                   ' Resetting here matters: the raw-data phase fills "MeasLocs" again and indexes
                   ' Tables(0).Rows by position. When this branch is skipped, the earlier MeasLocs
                   ' table had no rows, so the later fill still holds only the new locations.
                   dsMeasurementLocs = New DataSet
               End If

               ' SqlCommandBuilder generates INSERT commands from each adapter's single-table
               ' schema-only SELECT, so the rows added above can be written without hand-written
               ' SQL.
               Dim belmemexMeasLocCb As SqlCommandBuilder
               Dim belmemexDynMeasCb As SqlCommandBuilder

               belmemexMeasLocCb = New SqlCommandBuilder(belmemexMeasLocDa)
               belmemexDynMeasCb = New SqlCommandBuilder(belmemexDynMeasDa)

               ' Hands the meas_event and mevent_num_data tables, with their builders and table
               ' names, to UpdateInOneTransaction. This happens even when the scalar branch added
               ' no rows.
               UpdateInOneTransaction(belmemexMeasLocCb, belmemexMeasLocDs, "InsMeasEvent", belmemexDynMeasCb, belmemexDynMeasDs, "InsMeasEventData")
               ' Only the mevent_num_data objects are disposed here. The meas_event dataset,
               ' adapter and builder are used again in the raw-data phase.
               belmemexDynMeasDs.Dispose()
               belmemexDynMeasDa.Dispose()
               belmemexDynMeasCb.Dispose()

               '*******************************************************************
               'Insert Raw Data into sp_raw_data Data
               'Data is in datatbase as raw data, so just need to do a direct insert
               '***********************************************************************
               '****************************************************************************************
               '3.  Fill Data Table
               '****************************************************************************************
               '*******************************************************************
               'Get DYNAMIC Data
               '*******************************************************************
               dsDynData = New DataSet


               ' Joins Test Info to TBL_CURRENT_DATA on both key value and time, so at most the
               ' rows of this one test are returned.
               sqlOle = "SELECT TBL_CURRENT_DATA.OLE_RAW_DATA, TBL_CURRENT_DATA.SGL_SAMP_FREQ, TBL_CURRENT_DATA.INT_NUM_SAMP " &
                        "FROM [" & mGlobal_sOrigDB & "].[Test Info] INNER JOIN [" & mGlobal_sOrigDB & "].TBL_CURRENT_DATA ON ([Test Info].TestDateTime = TBL_CURRENT_DATA.DAT_DATE_TIME) AND ([Test Info].KeyVal = TBL_CURRENT_DATA.TXT_KEY_VAL) " &
                        "WHERE ((([Test Info].KeyVal)=?) AND (([Test Info].TestDateTime)=?))"

               Dim daDynData As OleDbDataAdapter = New OleDbDataAdapter(sqlOle, AccessOleConnection)
               ' Positional parameters again: the machine number first, then the test time.
               daDynData.SelectCommand.Parameters.AddWithValue("?", MachineNumber)
               daDynData.SelectCommand.Parameters.Add("?", OleDbType.Date).Value = CDate(MEventRow("TestDateTime"))
               daDynData.Fill(dsDynData, "DynData")

               ' The raw-data phase runs only when the blob has length 98304. Option Strict Off
               ' makes .length a late-bound call on the cell value. Any other length skips the raw
               ' rows and the test event, and the function still returns True. No row, or a null
               ' blob, throws and returns False.
               If dsDynData.Tables(0).Rows(0).Item("ole_raw_data").length = 98304 Then


                   '*******************************************************************
                   'Get Meas Locations for this static test event
                   '*******************************************************************

                   sqlOle = "SELECT conv_ref_mlocs.AssetId, conv_ref_mlocs.belmemex_mloc_id, conv_ref_mlocs.meas_loc_id, conv_ref_mlocs.ml_db_site, conv_ref_mlocs.ml_db_id, conv_ref_mlocs.ml_type_code, " &
                            "conv_ref_mlocs.meas_loc_site " &
                            "FROM conv_ref_mlocs INNER JOIN conv_ref_point_info ON (conv_ref_mlocs.section_id = conv_ref_point_info.belmemex_as_sect_id) AND (conv_ref_mlocs.belmemex_mloc_id = conv_ref_point_info.belmemex_mloc_id) " &
                            "WHERE (((conv_ref_mlocs.section_id)=?) AND ((conv_ref_point_info.test_type_id)=14) AND ((conv_ref_point_info.point_type)='3')) ORDER BY conv_ref_mlocs.belmemex_mloc_id"

                   'Fill rotor current measlocs
                   daMeasurementLocs = New OleDbDataAdapter(sqlOle, AccessOleConnection)
                   ' The location query is filtered by this test's section id from MEventRow.
                   daMeasurementLocs.SelectCommand.Parameters.AddWithValue("?", MEventRow("belmemex_as_sect_id"))
                   daMeasurementLocs.Fill(dsMeasurementLocs, "MeasLocs")

                   '----------------------------------------------------------------------
                   'Initialize the data array
                   '   -one raw data record for rotor currents
                   '   - if more than one rotor in the spectrum section, two raw data
                   '     records will be required; one for current, one for flux
                   '----------------------------------------------------------------------
                   If MEventRow("belmemex_as_sect_id") <> 12 Then
                       ' ReDim vscalars(2) gives indices 0 to 2, so sections other than 12 produce
                       ' three raw rows. Section 12 gets vscalars(0), one element and one row.
                       ' dsMeasurementLocs must hold at least that many locations.
                       ReDim vscalars(2)
                   Else
                       ReDim vscalars(0)
                   End If

                   ' The start time is kept as a string from Now and parsed back with CDate below
                   ' to measure elapsed time.
                   Dim sOrigRawData As String
                   sOrigRawData = Now()

                   ' vscalars is only dimensioned before this call. The loops below store its
                   ' elements as raw_data, relying on this call to have filled them from
                   ' dsDynData.
                   Call Raw2Base64(dsDynData, _
                                   vscalars, _
                                   True, _
                                   False)
                   Dim dTime As Single
                   ' Whole seconds between the stored start time and now, around the Raw2Base64
                   ' call.
                   dTime = DateDiff(DateInterval.Second, CDate(sOrigRawData), Now)

                   ' Two branches with the same meas_event rows. They differ in ordering_seq and
                   ' in how max_units, number_of_samples and raw_data are set.
                   If MEventRow("belmemex_as_sect_id") <> 12 Then
                       ' One meas_event row and one raw row per vscalars element. Location ipos is
                       ' paired with array element ipos.
                       For ipos = 0 To UBound(vscalars, 1)
                           Dim row2 As DataRow
                           row2 = belmemexMeasLocDs.Tables(0).NewRow
                           row2.Item("Meas_Loc_Site") = dsMeasurementLocs.Tables(0).Rows(ipos).Item("Meas_Loc_Site")
                           row2.Item("Meas_Loc_Id") = dsMeasurementLocs.Tables(0).Rows(ipos).Item("Meas_Loc_Id")
                           row2.Item("gmt_event") = sGMTEvent
                           row2.Item("ml_db_site") = dsMeasurementLocs.Tables(0).Rows(ipos).Item("ml_db_site")
                           row2.Item("ml_db_id") = dsMeasurementLocs.Tables(0).Rows(ipos).Item("ml_db_id")
                           row2.Item("ml_type_code") = dsMeasurementLocs.Tables(0).Rows(ipos).Item("ml_type_code")
                           row2.Item("gmt_last_updated") = sGMTLoad
                           row2.Item("last_upd_db_site") = mGlobal_iSiteCode
                           row2.Item("last_upd_db_id") = mGlobal_iDbId
                           row2.Item("rstat_type_code") = 1
                           belmemexMeasLocDs.Tables(0).Rows.Add(row2)

                           Dim row3 As DataRow
                           row3 = belmemexRawDataDs.Tables(0).NewRow
                           row3.Item("Meas_Loc_Site") = dsMeasurementLocs.Tables(0).Rows(ipos).Item("Meas_Loc_Site")
                           row3.Item("Meas_Loc_Id") = dsMeasurementLocs.Tables(0).Rows(ipos).Item("Meas_Loc_Id")
                           row3.Item("gmt_event") = sGMTEvent
                           ' Gives ordering_seq 1, 2 and 3 for the three elements.
                           row3.Item("ordering_seq") = ipos + 1
                           row3.Item("eu_db_site") = "0000000000000000"
                           row3.Item("eu_db_id") = 0
                           row3.Item("eu_type_code") = 192
                           row3.Item("off_units") = 0
                           ' Uses VB floating division of the sample count by the sampling
                           ' frequency. For example, 2048 samples at 1024 give 2.
                           row3.Item("max_units") = CDbl(dsDynData.Tables(0).Rows(0).Item("INT_NUM_SAMP") / dsDynData.Tables(0).Rows(0).Item("SGL_SAMP_FREQ"))
                           ' The sample count is copied from the same source row used for
                           ' max_units, so the two stay consistent.
                           row3.Item("number_of_samples") = dsDynData.Tables(0).Rows(0).Item("INT_NUM_SAMP")
                           row3.Item("x_eu_db_site") = "0000000000000000"
                           row3.Item("x_eu_db_id") = 0
                           row3.Item("x_eu_type_code") = 30

                           '========================================================
                           'This reset needs to be done before the assignment
                           '========================================================
                           byteArray = vscalars(ipos)

                           row3.Item("raw_data") = byteArray
                           row3.Item("gmt_last_updated") = sGMTLoad
                           row3.Item("last_upd_db_site") = mGlobal_iSiteCode
                           row3.Item("last_upd_db_id") = mGlobal_iDbId
                           row3.Item("rstat_type_code") = 1
                           belmemexRawDataDs.Tables(0).Rows.Add(row3)
                       Next
                   Else
                       ' Section 12 branch. vscalars has a single element here, so this loop
                       ' writes one meas_event row and one raw row.
                       For ipos = 0 To UBound(vscalars, 1)
                           Dim row2 As DataRow
                           row2 = belmemexMeasLocDs.Tables(0).NewRow
                           row2.Item("Meas_Loc_Site") = dsMeasurementLocs.Tables(0).Rows(ipos).Item("Meas_Loc_Site")
                           row2.Item("Meas_Loc_Id") = dsMeasurementLocs.Tables(0).Rows(ipos).Item("Meas_Loc_Id")
                           row2.Item("gmt_event") = sGMTEvent
                           row2.Item("ml_db_site") = dsMeasurementLocs.Tables(0).Rows(ipos).Item("ml_db_site")
                           row2.Item("ml_db_id") = dsMeasurementLocs.Tables(0).Rows(ipos).Item("ml_db_id")
                           row2.Item("ml_type_code") = dsMeasurementLocs.Tables(0).Rows(ipos).Item("ml_type_code")
                           row2.Item("gmt_last_updated") = sGMTLoad
                           row2.Item("last_upd_db_site") = mGlobal_iSiteCode
                           row2.Item("last_upd_db_id") = mGlobal_iDbId
                           row2.Item("rstat_type_code") = 1
                           belmemexMeasLocDs.Tables(0).Rows.Add(row2)

                           Dim row3 As DataRow
                           row3 = belmemexRawDataDs.Tables(0).NewRow
                           row3.Item("Meas_Loc_Site") = dsMeasurementLocs.Tables(0).Rows(ipos).Item("Meas_Loc_Site")
                           row3.Item("Meas_Loc_Id") = dsMeasurementLocs.Tables(0).Rows(ipos).Item("Meas_Loc_Id")
                           row3.Item("gmt_event") = sGMTEvent
                           ' With only one raw row, ordering_seq is fixed at 1.
                           row3.Item("ordering_seq") = 1
                           row3.Item("eu_db_site") = "0000000000000000"
                           row3.Item("eu_db_id") = 0
                           row3.Item("eu_type_code") = 192
                           row3.Item("off_units") = 0
                           ' Fixed values here replace the sample-count arithmetic of the other
                           ' branch, so this section does not read INT_NUM_SAMP or SGL_SAMP_FREQ.
                           row3.Item("max_units") = 12288
                           row3.Item("number_of_samples") = 2048
                           ' Stores the element directly, without going through byteArray.
                           row3.Item("raw_data") = vscalars(ipos)
                           row3.Item("gmt_last_updated") = sGMTLoad
                           row3.Item("last_upd_db_site") = mGlobal_iSiteCode
                           row3.Item("last_upd_db_id") = mGlobal_iDbId
                           row3.Item("rstat_type_code") = 1
                           belmemexRawDataDs.Tables(0).Rows.Add(row3)

                       Next
                   End If

                   '****************************************************************************************
                   '4. Update database with new rows
                   '****************************************************************************************
                   Dim sqlCb2 As SqlCommandBuilder
                   ' Builds INSERT commands for the raw-data adapter.
                   sqlCb2 = New SqlCommandBuilder(belmemexRawDataDa)

                   ' Reuses the meas_event builder and dataset from the scalar phase, so the raw
                   ' locations' meas_event rows are written together with the raw-data rows.
                   UpdateInOneTransaction(belmemexMeasLocCb, belmemexMeasLocDs, "InsMeasEvent", sqlCb2, belmemexRawDataDs, "InsSPRawData")

                   ' Releases the remaining SQL objects. After this only the test-event insert
                   ' uses the connections.
                   belmemexMeasLocDs.Dispose() : belmemexMeasLocDa.Dispose() : belmemexRawDataDs.Dispose() : belmemexRawDataDa.Dispose() : belmemexMeasLocCb.Dispose()
                   sqlCb2.Dispose()

                   '**********************************************************************
                   'Insert the test event record
                   '***********************************************************************
                   InsertBelmemexTestEvent(AccessOleConnection, mGlobal_iSiteCode, AssetUUId, MachineNumber, ifilenum, MEventRow.Item("TestDateTime"), True, MEventRow.Item("belmemex_as_sect_id"), 14, 0, 0)
               End If
               ' Lets the progress form process pending messages before the call returns.
               Application.DoEvents()

               ' Also reached when the gate skipped the scalar rows or the blob length did not
               ' match, so True does not mean that raw data was written.
               InsertHiLowResTest = True

           Catch ex As Exception
               ' Any failure, in reading, converting or writing, lands here. No rollback of rows
               ' already handed to UpdateInOneTransaction is done in this method.
               InsertHiLowResTest = False
               ' In a VB Catch block the Err object reflects the caught exception. Its
               ' description, number and source, plus the machine number, are written to file
               ' ifilenum, which the caller must have opened.
               PrintLine(ifilenum, Now & vbCrLf & "Error Occurred In Function InsertHiLowResTest: " & Err.Description & vbCrLf & "Number: " & CStr(Err.Number) & vbCrLf & "Source: " & Err.Source & vbCrLf & "Machine #: " & MachineNumber & vbCrLf)
           End Try

       End Function

End Class
