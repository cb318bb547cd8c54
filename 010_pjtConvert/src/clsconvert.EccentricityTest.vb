' Copies one eccentricity test from the Access source into the SQL Server measurement tables. It
' first reads empty schemas of meas_event, BelmeMex_sp_raw_data and mevent_num_data so new rows
' carry the server's columns. It then matches each scalar reading (point_type '1', test type 11)
' to a measurement location and saves event and numeric-data rows through UpdateInOneTransaction.
' If the raw waveform blob is present and exactly 98304 bytes long, it passes that blob to
' Raw2Base64, adds event and raw-data rows for the point_type '3' locations, saves them, and calls
' InsertBelmemexTestEvent. Any exception is logged to file number ifilenum and makes the function
' return False.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.FileIO
Imports Util

Partial Public Class clsconvert

 ''' <summary>
 ''' Returns True when both stages finish or are skipped for lack of data, and False when any step
 ''' throws. MEventRow must supply TestDateTime and belmemex_as_sect_id. MachineNumber is the source
 ''' key value and AssetUUId selects the target locations.
 ''' </summary>
 Public Function InsertEccentricityTest(ByRef AccessOleConnection As OleDb.OleDbConnection, ByRef MeasLocSite As String, ByVal MeasLocId As Integer, ByRef AssetOrgSite As String, ByRef AssetUUId As String, ByRef MachineNumber As String, ByRef AssetType As Short, ByVal ifilenum As Short, ByRef MEventRow As DataRow) As Boolean

  Dim GMTNow As String
  Dim GMTLocal As String
  Dim strParamArray() As Object
  Dim i As Short
  Dim tempdate As String
  Dim TimeDiff As Single

  Dim Strsql As String
  ' With As New, each of these four variables gets its own empty DataSet.
  Dim dynds, MeasEventDataDS, MeasEventDS, ScalarDS As New DataSet

  ' DoEvents lets the progress form repaint while this long conversion runs on the UI thread.
  _progressFormInstance.lblProgress.Text = "Inserting Eccentricity Test"
  Application.DoEvents()

  Try
   ' GMTNow stamps gmt_last_updated on every inserted row. GMTLocal is the test's own time,
   ' converted to GMT and reformatted with FormatDate style 11, and it becomes gmt_event for every
   ' row.
   GMTNow = clsUtil.GetNowGMT()
   GMTLocal = clsUtil.ConvertToGMT(CDate(MEventRow.Item("TestDateTime")), Nothing)
   GMTLocal = clsUtil.FormatDate(CDate(GMTLocal), 11)

   ' The condition 0 = 1 returns no rows but still loads the column schema. That lets NewRow build
   ' correctly shaped rows, and the same adapter later drives a SqlCommandBuilder to generate the
   ' INSERT.
   Strsql = "select * from meas_event where 0 = 1"
   Dim GMEMEAdaptor As New SqlClient.SqlDataAdapter(Strsql, _sqlConnection)

   Dim GMEMEDS As New DataSet
       GMEMEAdaptor.Fill(GMEMEDS, "InsMeasEvent")

       '***************************************************************************************************
       '* Get sp raw data table structure
       Strsql = "select * from BelmeMex_sp_raw_data where 0 = 1"

       ' Raw-waveform target table, filled only in the second stage.
       Dim SPRawDataAdapter As New SqlClient.SqlDataAdapter(Strsql, _sqlConnection)
       Dim SPRawDataDS As New DataSet

       SPRawDataAdapter.Fill(SPRawDataDS, "InsSPRawData")

       '***************************************************************************************************
       '* Get meas event data table structure
       Strsql = "select * from mevent_num_data where 0 = 1"

       ' Numeric-reading target table, filled in the scalar stage and committed with the first
       ' batch of event rows.
       Dim GMEMEDataAdaptor As New SqlClient.SqlDataAdapter(Strsql, _sqlConnection)
       Dim GMEMEDataDS As New DataSet

       GMEMEDataAdaptor.Fill(GMEMEDataDS, "InsMeasEventData")

       '***************************************************************************************************
       '* Get machine info
       Strsql = "SELECT conv_ref_mlocs.AssetId, conv_ref_mlocs.belmemex_mloc_id, conv_ref_mlocs.meas_loc_id, " & _
         "conv_ref_mlocs.ml_db_site, conv_ref_mlocs.ml_db_id, conv_ref_mlocs.ml_type_code, conv_ref_mlocs.meas_loc_site " & _
         "FROM conv_ref_mlocs INNER JOIN conv_ref_point_info ON (conv_ref_mlocs.section_id = conv_ref_point_info.belmemex_as_sect_id) AND " & _
         "(conv_ref_mlocs.belmemex_mloc_id = conv_ref_point_info.belmemex_mloc_id) " & _
         "WHERE (((conv_ref_point_info.point_type)='1') AND ((conv_ref_point_info.test_type_id)=11))  " & _
         "ORDER BY conv_ref_point_info.ordering_seq"

       ' Scalar locations for test type 11. Only the row count is used here, as the gate for the
       ' scalar stage.
       Dim MEventsAdaptor As New OleDb.OleDbDataAdapter(Strsql, AccessOleConnection)
       Dim MeasLocRow As DataRow

       MEventsAdaptor.Fill(MeasEventDS, "MeasLocs")

       If MeasEventDS.Tables(0).Rows.Count > 0 Then
           'get the readings
           Strsql = "SELECT conv_ref_point_info.point_name From conv_ref_point_info WHERE (((conv_ref_point_info.test_type_id)=11) AND ((conv_ref_point_info.belmemex_as_sect_id)=" & MEventRow.Item("belmemex_as_sect_id") & ") AND ((conv_ref_point_info.point_type)='1')) ORDER BY conv_ref_point_info.ordering_seq"

           ' The point names for this section, in ordering_seq order, become the column list of
           ' the next query.
           MEventsAdaptor = New OleDb.OleDbDataAdapter(Strsql, AccessOleConnection)
           MEventsAdaptor.Fill(ScalarDS, "ScalarData")

           Strsql = "Select "
           For Each row As DataRow In ScalarDS.Tables(0).Rows
               Strsql = Strsql & row.Item("point_name") & ", "
           Next
           ' Left drops the trailing ", ". For example, points A and B give "Select A, B, ", which
           ' is trimmed to "Select A, B". The date is written as a Jet # literal in invariant
           ' MM/dd/yyyy form, and the escaped slashes keep it culture independent.
           Strsql = Left(Strsql, Len(Strsql) - 2) & " from [" & mGlobal.mGlobal_sOrigDB & "].TBL_ECCENTRICITY WHERE TXT_KEY_VAL =?" & _
             " AND DAT_DATE_TIME=#" & CDate(MEventRow.Item("TestDateTime")).ToString("MM\/dd\/yyyy HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & "#"

           ScalarDS = New DataSet
           MEventsAdaptor = New OleDb.OleDbDataAdapter(Strsql, AccessOleConnection)
           ' OleDb parameters bind by position to the ?, so the name is ignored. A Nothing machine
           ' number is sent as an empty string.
           MEventsAdaptor.SelectCommand.Parameters.AddWithValue("@KeyVal", If(MachineNumber, String.Empty))
           MEventsAdaptor.Fill(ScalarDS, "ScalarData")


           ' Added ref_belmemex_meas_loc.belmemex_as_sect_id to the join below so the correct Meas_loc record (based on the section_id (or belmemex_as_sect_id))
           ' is selected.  Before this join column was added you could get multiple measloc records i.e. when there are two vibe machines with
           ' the same name.
           Strsql = "SELECT ref_belmemex_meas_loc.eu_db_site, ref_belmemex_meas_loc.eu_db_id, ref_belmemex_meas_loc.eu_type_code, " & _
              "ref_belmemex_meas_loc.ml_db_site, ref_belmemex_meas_loc.ml_db_id, ref_belmemex_meas_loc.ml_type_code, " & _
              "conv_ref_mlocs.meas_loc_id, conv_ref_mlocs.meas_loc_site " & _
              "FROM (ref_belmemex_meas_loc INNER JOIN conv_ref_mlocs ON " & _
              "(ref_belmemex_meas_loc.belmemex_mloc_id = conv_ref_mlocs.belmemex_mloc_id) AND " & _
              "(ref_belmemex_meas_loc.belmemex_as_sect_id = conv_ref_mlocs.section_id) AND " & _
              "(ref_belmemex_meas_loc.ml_db_site = conv_ref_mlocs.ml_db_site) AND " & _
              "(ref_belmemex_meas_loc.ml_db_id = conv_ref_mlocs.ml_db_id) AND " & _
              "(ref_belmemex_meas_loc.ml_type_code = conv_ref_mlocs.ml_type_code)) " & _
              "INNER JOIN conv_ref_point_info ON " & _
              "(ref_belmemex_meas_loc.belmemex_as_sect_id = conv_ref_point_info.belmemex_as_sect_id) AND " & _
              "(ref_belmemex_meas_loc.belmemex_mloc_id = conv_ref_point_info.belmemex_mloc_id) " & _
              "WHERE (((conv_ref_point_info.test_type_id)=11) AND ((conv_ref_point_info.point_type)='1') AND " & _
              "((conv_ref_mlocs.AssetId)=?)) " & _
              "ORDER BY conv_ref_point_info.ordering_seq"

           ' This uses the same ordering_seq order as the point-name query, so the r-th location
           ' row lines up with the r-th column of the scalar row.
           MEventsAdaptor = New OleDb.OleDbDataAdapter(Strsql, AccessOleConnection)
           MEventsAdaptor.SelectCommand.Parameters.AddWithValue("@AssetId", If(AssetUUId, String.Empty))

           MEventsAdaptor.Fill(MeasEventDataDS, "MeasEventData")

           ' r indexes columns of the first scalar row only. If no eccentricity row matched,
           ' Rows(0) throws and the Catch returns False.
           Dim r As Integer = 0
           For Each MeasLocRow In MeasEventDataDS.Tables(0).Rows
               ' A DBNull reading skips that location completely, so it gets neither an event row
               ' nor a data row. r still advances below, so the later columns stay aligned.
               If Not IsDBNull(ScalarDS.Tables(0).Rows(0).Item(r)) Then
                   Dim NewRow As DataRow = GMEMEDS.Tables(0).NewRow
                   NewRow.Item("Meas_Loc_Site") = MeasLocRow.Item("Meas_Loc_Site")
                   NewRow.Item("Meas_Loc_Id") = MeasLocRow.Item("Meas_Loc_Id")
                   NewRow.Item("gmt_event") = GMTLocal
                   NewRow.Item("ml_db_site") = MeasLocRow.Item("ml_db_site")
                   NewRow.Item("ml_db_id") = MeasLocRow.Item("ml_db_id")
                   NewRow.Item("ml_type_code") = MeasLocRow.Item("ml_type_code")
                   NewRow.Item("gmt_last_updated") = GMTNow
                   NewRow.Item("last_upd_db_site") = mGlobal_iSiteCode
                   NewRow.Item("last_upd_db_id") = mGlobal_iDbId
                   NewRow.Item("rstat_type_code") = 1
                   GMEMEDS.Tables(0).Rows.Add(NewRow)

                   ' This data row shares Meas_Loc_Site, Meas_Loc_Id and gmt_event with the event
                   ' row above, which ties the two rows together.
                   Dim DataRow As DataRow = GMEMEDataDS.Tables(0).NewRow
                   DataRow.Item("Meas_Loc_Site") = MeasLocRow.Item("Meas_Loc_Site")
                   DataRow.Item("Meas_Loc_Id") = MeasLocRow.Item("Meas_Loc_Id")
                   DataRow.Item("gmt_event") = GMTLocal
                   DataRow.Item("eu_db_site") = MeasLocRow.Item("eu_db_site")
                   DataRow.Item("eu_db_id") = MeasLocRow.Item("eu_db_id")
                   DataRow.Item("eu_type_code") = MeasLocRow.Item("eu_type_code")
                   DataRow.Item("lc_status") = 0
                   DataRow.Item("data_value") = ScalarDS.Tables(0).Rows(0).Item(r)
                   DataRow.Item("gmt_last_updated") = GMTNow
                   DataRow.Item("last_upd_db_site") = mGlobal_iSiteCode
                   DataRow.Item("last_upd_db_id") = mGlobal_iDbId
                   DataRow.Item("lc_belmemex_class_type_id") = 2 ' Vibe
                   DataRow.Item("lc_belmemex_tech_type_id") = 2 ' New field to save the type of point/CBM Reliability Analysis, Vibration Analysis
                   DataRow.Item("rstat_type_code") = 1
                   GMEMEDataDS.Tables(0).Rows.Add(DataRow)
               End If
               r += 1
           Next


           ' MeasEventDS must be emptied here. Otherwise the later Fill into "MeasLocs" would
           ' append the point_type '3' rows after these scalar locations, and Rows(i) would pick
           ' the wrong ones.
           ScalarDS = New DataSet
           MeasEventDS = New DataSet

       End If

       '*****************************************************************************************************

       Dim GEMECmdBuilder As New SqlClient.SqlCommandBuilder(GMEMEAdaptor)
       ' The builders derive INSERT commands from the schema-only selects. Event rows and numeric
       ' rows are handed to UpdateInOneTransaction together as one pair.
       Dim GMEMEDTACmdBuilder As New SqlClient.SqlCommandBuilder(GMEMEDataAdaptor)

       UpdateInOneTransaction(GEMECmdBuilder, GMEMEDS, "InsMeasEvent", GMEMEDTACmdBuilder, GMEMEDataDS, "InsMeasEventData")

       ' Only the numeric-data objects are released now. GMEMEDS, its adapter and GEMECmdBuilder
       ' are reused for the raw-data stage.
       GMEMEDataDS.Dispose()
       GMEMEDataAdaptor.Dispose()
       GMEMEDTACmdBuilder.Dispose()

       dynds = New DataSet

       ' Fetches the raw blob, the sampling frequency and the sample count, matching Test Info to
       ' TBL_ECCENTRICITY on both key value and timestamp.
       Strsql = "SELECT TBL_ECCENTRICITY.OLE_RAW_DATA, TBL_ECCENTRICITY.SGL_SAMP_FREQ, " & _
         "TBL_ECCENTRICITY.INT_NUM_SAMP " & _
         "FROM [" & mGlobal.mGlobal_sOrigDB & "].[Test Info] INNER JOIN [" & mGlobal.mGlobal_sOrigDB & "].TBL_ECCENTRICITY " & _
         "ON ([Test Info].TestDateTime = TBL_ECCENTRICITY.DAT_DATE_TIME) AND ([Test Info].KeyVal = TBL_ECCENTRICITY.TXT_KEY_VAL) " & _
         "WHERE ((([Test Info].KeyVal)=?) AND (([Test Info].TestDateTime)=#" & CDate(MEventRow.Item("TestDateTime")).ToString("MM\/dd\/yyyy HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & "#))"

       MEventsAdaptor = New OleDb.OleDbDataAdapter(Strsql, AccessOleConnection)
       MEventsAdaptor.SelectCommand.Parameters.AddWithValue("@KeyVal", If(MachineNumber, String.Empty))

       MEventsAdaptor.Fill(dynds, "DynData")

       ' Point_type '3' locations of this section receive the raw waveform rows, matched by
       ' position in the loop below.
       Strsql = "SELECT conv_ref_mlocs.AssetId, conv_ref_mlocs.belmemex_mloc_id, conv_ref_mlocs.meas_loc_id, " & _
         "conv_ref_mlocs.ml_db_site, conv_ref_mlocs.ml_db_id, conv_ref_mlocs.ml_type_code, conv_ref_mlocs.meas_loc_site " & _
         "FROM conv_ref_mlocs INNER JOIN conv_ref_point_info ON (conv_ref_mlocs.section_id = conv_ref_point_info.belmemex_as_sect_id) AND " & _
         "(conv_ref_mlocs.belmemex_mloc_id = conv_ref_point_info.belmemex_mloc_id) " & _
         "WHERE (((conv_ref_mlocs.section_id)=" & MEventRow.Item("belmemex_as_sect_id") & ") AND ((conv_ref_point_info.test_type_id)=11) " & _
         "AND ((conv_ref_point_info.point_type)='3'))"
       'add other if raw
       If dynds.Tables(0).Rows.Count > 0 AndAlso Not IsDBNull(dynds.Tables(0).Rows(0).Item("ole_raw_data")) AndAlso dynds.Tables(0).Rows(0).Item("ole_raw_data").length = 98304 Then
           ' This stage runs only when a row exists, its blob is not null, and the blob length
           ' equals 98304. Otherwise raw processing is skipped and the function still returns
           ' True.
           MEventsAdaptor = New OleDb.OleDbDataAdapter(Strsql, AccessOleConnection)

           MEventsAdaptor.Fill(MeasEventDS, "MeasLocs")
           If dynds.Tables(0).Rows.Count > 0 Then
               ' Three slots (0 to 2) are prepared for Raw2Base64 to fill. The loop then runs to
               ' UBound, and MeasEventDS needs a location row for each index or Rows(i) throws.
               ReDim strParamArray(2)
               ' tempdate and TimeDiff measure the whole seconds spent in Raw2Base64.
               tempdate = Now

               Raw2Base64(dynds, strParamArray, True, False)
               TimeDiff = DateDiff(DateInterval.Second, CDate(tempdate), Now)

               For i = 0 To UBound(strParamArray)
                   ' Each raw channel needs its own meas_event row with the same gmt_event, just
                   ' as in the scalar stage.
                   Dim NewRow As DataRow = GMEMEDS.Tables(0).NewRow
                   NewRow.Item("Meas_Loc_Site") = MeasEventDS.Tables(0).Rows(i).Item("Meas_Loc_Site")
                   NewRow.Item("Meas_Loc_Id") = MeasEventDS.Tables(0).Rows(i).Item("Meas_Loc_Id")
                   NewRow.Item("gmt_event") = GMTLocal
                   NewRow.Item("ml_db_site") = MeasEventDS.Tables(0).Rows(i).Item("ml_db_site")
                   NewRow.Item("ml_db_id") = MeasEventDS.Tables(0).Rows(i).Item("ml_db_id")
                   NewRow.Item("ml_type_code") = MeasEventDS.Tables(0).Rows(i).Item("ml_type_code")
                   NewRow.Item("gmt_last_updated") = GMTNow
                   NewRow.Item("last_upd_db_site") = mGlobal_iSiteCode
                   NewRow.Item("last_upd_db_id") = mGlobal_iDbId
                   NewRow.Item("rstat_type_code") = 1
                   GMEMEDS.Tables(0).Rows.Add(NewRow)

                   Dim SPRawDataRow As DataRow = SPRawDataDS.Tables(0).NewRow
                   SPRawDataRow.Item("Meas_Loc_Site") = MeasEventDS.Tables(0).Rows(i).Item("Meas_Loc_Site")
                   SPRawDataRow.Item("Meas_Loc_Id") = MeasEventDS.Tables(0).Rows(i).Item("Meas_Loc_Id")
                   SPRawDataRow.Item("gmt_event") = GMTLocal
                   ' Channels are numbered from 1 in slot order.
                   SPRawDataRow.Item("ordering_seq") = i + 1
                   SPRawDataRow.Item("eu_db_site") = "0000000000000000"
                   SPRawDataRow.Item("eu_db_id") = 0
                   SPRawDataRow.Item("eu_type_code") = 192
                   SPRawDataRow.Item("off_units") = 0
                   ' Sample count divided by sampling frequency gives the capture length. For
                   ' example, 4096 samples at 2048 gives 2.0.
                   SPRawDataRow.Item("max_units") = CDbl(dynds.Tables(0).Rows(0).Item("INT_NUM_SAMP") / dynds.Tables(0).Rows(0).Item("SGL_SAMP_FREQ"))
                   SPRawDataRow.Item("number_of_samples") = dynds.Tables(0).Rows(0).Item("INT_NUM_SAMP")
                   SPRawDataRow.Item("x_eu_db_site") = "0000000000000000"
                   SPRawDataRow.Item("x_eu_db_id") = 0
                   SPRawDataRow.Item("x_eu_type_code") = 30

                   ' byteArray, declared at class level, takes the i-th slot. Option Strict Off
                   ' allows the implicit conversion from Object.
                   byteArray = strParamArray(i)

                   SPRawDataRow.Item("raw_data") = byteArray ' is returned as byte array

                   SPRawDataRow.Item("gmt_last_updated") = GMTNow
                   SPRawDataRow.Item("last_upd_db_site") = mGlobal_iSiteCode
                   SPRawDataRow.Item("last_upd_db_id") = mGlobal_iDbId
                   SPRawDataRow.Item("rstat_type_code") = 1
                   SPRawDataDS.Tables(0).Rows.Add(SPRawDataRow)
               Next

               ' Cleared so no stale location rows remain in MeasEventDS.
               MeasEventDS = New DataSet

               Dim SPRawDataCmdBuilder As New SqlClient.SqlCommandBuilder(SPRawDataAdapter)

               ' GMEMEDS now also holds the event rows added in this stage. They are saved
               ' together with the raw rows, after which the test event is recorded with test type
               ' 11.
               UpdateInOneTransaction(GEMECmdBuilder, GMEMEDS, "InsMeasEvent", SPRawDataCmdBuilder, SPRawDataDS, "InsSPRawData")

               GMEMEDS.Dispose()
               GMEMEAdaptor.Dispose()
               SPRawDataDS.Dispose()
               SPRawDataAdapter.Dispose()
               GEMECmdBuilder.Dispose()
               SPRawDataCmdBuilder.Dispose()

               'insert into alarm table
               Call InsertBelmemexTestEvent(AccessOleConnection, mGlobal_iSiteCode, _
                            AssetUUId, _
                            MachineNumber, ifilenum, MEventRow.Item("TestDateTime"), True, MEventRow("belmemex_as_sect_id"), 11, 0, 0)
           End If

           ' Drops the raw data table once it has been written.
           dynds = New DataSet

       End If

       ' Gives the progress form another chance to repaint before returning.
       Application.DoEvents()

       InsertEccentricityTest = True
   Catch exc As Exception
       InsertEccentricityTest = False
       ' In VB.NET the Err object reflects the caught exception. The machine number is included to
       ' help trace which source record failed.
       PrintLine(ifilenum, Now & vbCrLf & "Error Occurred In Function InsertEccentricityTest: " & Err.Description & vbCrLf & "Number: " & Err.Number & vbCrLf & "Source: " & Err.Source & vbCrLf & "Machine #: " & MachineNumber & vbCrLf)
   End Try


 End Function


End Class
