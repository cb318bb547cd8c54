' Converts one startup test from the source Access database into the SQL Server tables, working
' from the event row passed in as MEventRow. Empty SQL Server tables are loaded first only for
' their schemas. Then each type '1' point gets a meas_event row and a mevent_num_data row holding
' its TBL_START_UP scalar value, and these go to UpdateInOneTransaction. Next the raw startup blob
' is read. If its length is at least 3600, Raw2Base64Demod splits it into waveforms, each saved as
' a meas_event row plus a BelmeMex_sp_raw_data row, and InsertBelmemexTestEvent records the event
' with test type 12. Any exception is written to the open file ifilenum and the function returns
' False.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Util

Partial Public Class clsconvert
	
	'===============================================================================================
	' This function will insert the startup test raw data into the database
	'===============================================================================================
	
	Public Function InsertStartupTest(ByRef AccessOleConnection As OleDbConnection, ByRef MeasLocSite As String, ByVal MeasLocId As Integer, ByRef AssetOrgSite As String, ByRef AssetUUId As String, ByRef MachineNumber As String, ByRef AssetType As Short, ByVal ifilenum As Short, ByRef MEventRow As DataRow) As Boolean
		
		' GMTDate is the conversion time stamp written as gmt_last_updated on every row; localDate
		' becomes gmt_event on every row.
		Dim GMTDate As String = ""
		Dim localDate As String = ""
		Dim Startup_Waveform() As Object
		Dim scalarCount As Short
		Dim sRaw2BaseStartTime As String = ""
		Dim iRaw2BaseTimer As Single
		Dim sSchemaSql, sSql As String
		Dim sqlDS As New DataSet
		Dim AccessDs As New DataSet
		Dim rawDS As New DataSet
		Dim scalarDS As New DataSet
		
		' The label update and DoEvents let the progress form repaint during this long synchronous
		' call.
		_progressFormInstance.lblProgress.Text = "Inserting Startup Test"
		Application.DoEvents()
		
		Try
			
			GMTDate = clsUtil.GetNowGMT()
			
			'Create DataSets for Meas_event
			sSchemaSql = "select * from meas_event where 0 = 1"
			' The 0 = 1 filter returns no rows, so Fill only builds empty tables with the server's
			' columns; new rows are added to these, and command builders later create the INSERTs
			' from the same adapters.
			Dim sqlAdapter As New SqlDataAdapter(sSchemaSql, _sqlConnection)
			Dim sqlMeasEventDs As New DataSet
			sqlAdapter.Fill(sqlMeasEventDs, "InsMeasEvent")
			
			sSchemaSql = "select * from BelmeMex_sp_raw_data where 0 = 1"
			Dim sqlAdapterSP As New SqlDataAdapter(sSchemaSql, _sqlConnection)
			Dim sqlSPRawDataDs As New DataSet
			sqlAdapterSP.Fill(sqlSPRawDataDs, "InsSPRawData") 'This is essentially the table that houses the raw waveforms now
			
			sSchemaSql = "select * from mevent_num_data where 0 = 1"
			Dim sqlDataAdapter As New SqlDataAdapter(sSchemaSql, _sqlConnection)
			Dim sqlMeasEventDataDs As New DataSet
			sqlDataAdapter.Fill(sqlMeasEventDataDs, "InsMeasEventData")
			
			' Finds measurement locations for the type '1' points of test type 12 that match the
			' source Test Info row at exactly this test time, ordered by ordering_seq; the time is
			' written with the invariant culture inside # delimiters for Access.
			sSql = "SELECT ref_belmemex_meas_loc.eu_db_site, ref_belmemex_meas_loc.eu_db_id, ref_belmemex_meas_loc.eu_type_code, ref_belmemex_meas_loc.ml_db_site, " & "ref_belmemex_meas_loc.ml_db_id, ref_belmemex_meas_loc.ml_type_code, conv_ref_mlocs.meas_loc_id, conv_ref_mlocs.meas_loc_site " & "FROM ((ref_belmemex_meas_loc INNER JOIN conv_ref_mlocs " & "ON (ref_belmemex_meas_loc.ml_type_code = conv_ref_mlocs.ml_type_code) " & "AND (ref_belmemex_meas_loc.ml_db_id = conv_ref_mlocs.ml_db_id) " & "AND (ref_belmemex_meas_loc.ml_db_site = conv_ref_mlocs.ml_db_site) " & "AND (ref_belmemex_meas_loc.belmemex_as_sect_id = conv_ref_mlocs.section_id) " & "AND (ref_belmemex_meas_loc.belmemex_mloc_id = conv_ref_mlocs.belmemex_mloc_id)) " & "INNER JOIN conv_ref_point_info ON (ref_belmemex_meas_loc.belmemex_mloc_id = conv_ref_point_info.belmemex_mloc_id) " & "AND (ref_belmemex_meas_loc.belmemex_as_sect_id = conv_ref_point_info.belmemex_as_sect_id)) " & "INNER JOIN [" & mGlobal_sOrigDB & "].[Test Info] ON conv_ref_mlocs.KeyVal = [Test Info].KeyVal " & "WHERE (((conv_ref_point_info.test_type_id)=12) " & "AND ((conv_ref_point_info.point_type)='1') AND (([Test Info].TestDateTime)=#" & CDate(MEventRow.Item("TestDateTime")).ToString("MM/dd/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "#)) ORDER BY conv_ref_point_info.ordering_seq"
			
			Dim cmdMeasLocs As New OleDbDataAdapter(sSql, AccessOleConnection)
			cmdMeasLocs.Fill(AccessDs, "MeasLocs")
			
			' The event time goes through ConvertToGMT and is then reformatted with format code
			' 12.
			localDate = clsUtil.ConvertToGMT(MEventRow.Item("TestDateTime"), Nothing)
			localDate = clsUtil.FormatDate(localDate, 12)
			
			' With no scalar locations, no rows are added, but the empty tables still go to the
			' first update and the waveform step still runs.
			If AccessDs.Tables(0).Rows.Count > 0 Then
				
				'Load Data For the Scalar step
				sSql = "SELECT conv_ref_point_info.point_name From conv_ref_point_info WHERE (((conv_ref_point_info.test_type_id)=12) AND ((conv_ref_point_info.belmemex_as_sect_id)=" & MEventRow.Item("belmemex_as_sect_id") & ") AND ((conv_ref_point_info.point_type)='1')) order by conv_ref_point_info.point_name DESC"
				' Point names are sorted descending, and that order fixes the column order of the
				' next query, so column i of its result is paired with the i-th location row
				' purely by position.
				cmdMeasLocs = New OleDbDataAdapter(sSql, AccessOleConnection)
				cmdMeasLocs.Fill(scalarDS, "ScalarData")
				
				sSql = "Select "
				
				For Each PointRow As DataRow In scalarDS.Tables(0).Rows
					
					sSql = sSql & PointRow.Item("point_name") & ", "
					
				Next 
				
				' Left drops the trailing ", "; with no point names it would cut into "Select"
				' itself, and the failing query would land in the Catch. SGL_AMP is appended after
				' all point columns. OleDb binds the ? placeholder by position, not by the
				' parameter name.
				sSql = Microsoft.VisualBasic.Left(sSql, Len(sSql) - 2) & " , SGL_AMP as 'Sample Time' from [" & mGlobal_sOrigDB & "].TBL_START_UP WHERE TXT_KEY_VAL =? AND DAT_DATE_TIME=#" & CDate(MEventRow.Item("TestDateTime")).ToString("MM/dd/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "#"
				scalarDS = New DataSet
				cmdMeasLocs = New OleDbDataAdapter(sSql, AccessOleConnection)
				cmdMeasLocs.SelectCommand.Parameters.AddWithValue("@MachineNumber", MachineNumber)
				cmdMeasLocs.Fill(scalarDS, "ScalarData")
				
				' Runs the same query as above again, into rawDS; its ordering_seq order must line
				' up with the descending point-name columns of scalarDS.
				sSql = "SELECT ref_belmemex_meas_loc.eu_db_site, ref_belmemex_meas_loc.eu_db_id, ref_belmemex_meas_loc.eu_type_code, ref_belmemex_meas_loc.ml_db_site, " & "ref_belmemex_meas_loc.ml_db_id, ref_belmemex_meas_loc.ml_type_code, conv_ref_mlocs.meas_loc_id, conv_ref_mlocs.meas_loc_site " & "FROM ((ref_belmemex_meas_loc INNER JOIN conv_ref_mlocs " & "ON (ref_belmemex_meas_loc.ml_type_code = conv_ref_mlocs.ml_type_code) " & "AND (ref_belmemex_meas_loc.ml_db_id = conv_ref_mlocs.ml_db_id) " & "AND (ref_belmemex_meas_loc.ml_db_site = conv_ref_mlocs.ml_db_site) " & "AND (ref_belmemex_meas_loc.belmemex_as_sect_id = conv_ref_mlocs.section_id) " & "AND (ref_belmemex_meas_loc.belmemex_mloc_id = conv_ref_mlocs.belmemex_mloc_id)) " & "INNER JOIN conv_ref_point_info ON (ref_belmemex_meas_loc.belmemex_mloc_id = conv_ref_point_info.belmemex_mloc_id) " & "AND (ref_belmemex_meas_loc.belmemex_as_sect_id = conv_ref_point_info.belmemex_as_sect_id)) " & "INNER JOIN [" & mGlobal_sOrigDB & "].[Test Info] ON conv_ref_mlocs.KeyVal = [Test Info].KeyVal " & "WHERE (((conv_ref_point_info.test_type_id)=12) " & "AND ((conv_ref_point_info.point_type)='1') AND (([Test Info].TestDateTime)=#" & CDate(MEventRow.Item("TestDateTime")).ToString("MM/dd/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "#)) ORDER BY conv_ref_point_info.ordering_seq"
				
				cmdMeasLocs = New OleDbDataAdapter(sSql, AccessOleConnection)
				cmdMeasLocs.Fill(rawDS, "MeasEventData") 're-using the rawDS table here as it is essentially the same
				
				' scalarCount is the column index for each location; only row 0 of scalarDS is
				' read, so the first matching TBL_START_UP record supplies every value.
				scalarCount = 0
				For Each MLRow As DataRow In rawDS.Tables(0).Rows
					
					Dim MERow As DataRow
					MERow = sqlMeasEventDs.Tables(0).NewRow
					MERow.Item("Meas_Loc_Site") = MLRow.Item("Meas_Loc_Site")
					MERow.Item("Meas_Loc_Id") = MLRow.Item("Meas_Loc_Id")
					MERow.Item("gmt_event") = localDate
					MERow.Item("ml_db_site") = MLRow.Item("ml_db_site")
					MERow.Item("ml_db_id") = MLRow.Item("ml_db_id")
					MERow.Item("ml_type_code") = MLRow.Item("ml_type_code")
					MERow.Item("gmt_last_updated") = GMTDate
					MERow.Item("last_upd_db_site") = mGlobal_iSiteCode
					MERow.Item("last_upd_db_id") = mGlobal_iDbId
					MERow.Item("rstat_type_code") = 1
					sqlMeasEventDs.Tables(0).Rows.Add(MERow)
					
					Dim MEDataRow As DataRow
					MEDataRow = sqlMeasEventDataDs.Tables(0).NewRow
					MEDataRow.Item("Meas_Loc_Site") = MLRow.Item("Meas_Loc_Site")
					MEDataRow.Item("Meas_Loc_Id") = MLRow.Item("Meas_Loc_Id")
					MEDataRow.Item("gmt_event") = localDate
					MEDataRow.Item("eu_db_site") = MLRow.Item("eu_db_site")
					MEDataRow.Item("eu_db_id") = MLRow.Item("eu_db_id")
					MEDataRow.Item("eu_type_code") = MLRow.Item("eu_type_code")
					' A zero reading, and whatever sits at index 2 (the third location), is stored
					' as 1 with lc_status 1 instead of the reading; e.g. columns 5.2, 0, 7.1 give
					' data_value/lc_status of 5.2/0, 1/1 and 1/1.
					If scalarCount <> 2 Then
						' The comparison is late-bound, which Option Strict Off allows; if
						' scalarDS returned no row, Rows(0) throws and the function returns False.
						If scalarDS.Tables(0).Rows(0).Item(CInt(scalarCount)) = 0 Then
							MEDataRow.Item("data_value") = 1
							MEDataRow.Item("lc_status") = 1
						Else
							MEDataRow.Item("data_value") = scalarDS.Tables(0).Rows(0).Item(CInt(scalarCount))
							MEDataRow.Item("lc_status") = 0
						End If
					Else
						MEDataRow.Item("data_value") = 1
						MEDataRow.Item("lc_status") = 1
					End If
					MEDataRow.Item("gmt_last_updated") = GMTDate
					MEDataRow.Item("last_upd_db_site") = mGlobal_iSiteCode
					MEDataRow.Item("last_upd_db_id") = mGlobal_iDbId
					MEDataRow.Item("rstat_type_code") = 1
					MEDataRow.Item("lc_belmemex_class_type_id") = CInt(2) 'Primary Signal Data
					MEDataRow.Item("lc_belmemex_tech_type_id") = CInt(2) 'Trending
					sqlMeasEventDataDs.Tables(0).Rows.Add(MEDataRow)
					
					scalarCount = CShort(scalarCount + 1)
				Next MLRow
				
				' A fresh AccessDs makes the later Fill into "MeasLocs" start with an empty table
				' instead of appending to the scalar locations.
				scalarDS = New DataSet
				AccessDs = New DataSet
				
			End If
			
			' The builders derive INSERT commands from the adapters' schema-only SELECTs;
			' objSqlCmdBuilder is kept for the waveform update further down.
			Dim objSqlCmdBuilder As New SqlCommandBuilder(sqlAdapter)
			Dim sqlCmdBuilder As New SqlCommandBuilder(sqlDataAdapter)
			'Update Database
			
			UpdateInOneTransaction(objSqlCmdBuilder, sqlMeasEventDs, "InsMeasEvent", sqlCmdBuilder, sqlMeasEventDataDs, "InsMeasEventData")
			' Only the numeric-data objects are released here; the meas_event DataSet, adapter and
			' builder are reused for the waveforms.
			sqlMeasEventDataDs.Dispose()
			sqlDataAdapter.Dispose()
			sqlCmdBuilder.Dispose()
			
			sqlDS = New DataSet
			
			'Load startup data
			sSql = "SELECT TBL_START_UP.OLE_RAW_DATA, TBL_START_UP.SGL_SAMP_FREQ, TBL_START_UP.INT_NUM_SAMP FROM [" & mGlobal_sOrigDB & "].[Test Info] INNER JOIN [" & mGlobal_sOrigDB & "].TBL_START_UP ON ([Test Info].TestDateTime = TBL_START_UP.DAT_DATE_TIME) AND ([Test Info].KeyVal = TBL_START_UP.TXT_KEY_VAL) " & "WHERE ((([Test Info].KeyVal)=?) AND (([Test Info].TestDateTime)=#" & CDate(MEventRow.Item("TestDateTime")).ToString("MM/dd/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "#))"
			cmdMeasLocs = New OleDbDataAdapter(sSql, AccessOleConnection)
			cmdMeasLocs.SelectCommand.Parameters.AddWithValue("@MachineNumber", MachineNumber)
			cmdMeasLocs.Fill(sqlDS, "DynData")
			
			' Length is resolved late-bound on the field value; a shorter blob skips both the
			' waveform rows and InsertBelmemexTestEvent, while the scalar rows have already been
			' passed to the first update.
			If sqlDS.Tables(0).Rows(0).Item("ole_raw_data").length >= 3600 Then
				
				'Load MeasLocs for newly inserted test
				sSql = "SELECT conv_ref_mlocs.AssetId, conv_ref_mlocs.belmemex_mloc_id, conv_ref_mlocs.meas_loc_id, conv_ref_mlocs.ml_db_site, conv_ref_mlocs.ml_db_id, " & "conv_ref_mlocs.ml_type_code, conv_ref_mlocs.meas_loc_site FROM conv_ref_mlocs " & "INNER JOIN conv_ref_point_info " & "ON (conv_ref_mlocs.section_id = conv_ref_point_info.belmemex_as_sect_id) " & "AND (conv_ref_mlocs.belmemex_mloc_id = conv_ref_point_info.belmemex_mloc_id) " & "WHERE (((conv_ref_mlocs.section_id)=" & MEventRow.Item("belmemex_as_sect_id") & ") AND ((conv_ref_point_info.test_type_id)=12) " & "AND ((conv_ref_point_info.point_type)='3'))"
				
				' Fetches the type '3' points of this section, used in result order: the n-th
				' location gets the n-th waveform, so there must be at least as many rows as
				' waveforms.
				cmdMeasLocs = New OleDbDataAdapter(sSql, AccessOleConnection)
				cmdMeasLocs.Fill(AccessDs, "MeasLocs")
				
				' The array starts with one element and is passed to Raw2Base64Demod; the loop
				' below runs to whatever upper bound it has afterwards.
				ReDim Startup_Waveform(0)
				' Times the Raw2Base64Demod call in whole seconds.
				sRaw2BaseStartTime = CStr(Now)
				Raw2Base64Demod(sqlDS, Startup_Waveform, True, False)
				iRaw2BaseTimer = DateDiff(DateInterval.Second, CDate(sRaw2BaseStartTime), Now)
				For scalarCount = 0 To UBound(Startup_Waveform)
					
					Dim MERow As DataRow
					MERow = sqlMeasEventDs.Tables(0).NewRow
					MERow.Item("Meas_Loc_Site") = AccessDs.Tables(0).Rows(scalarCount).Item("Meas_Loc_Site")
					MERow.Item("Meas_Loc_Id") = AccessDs.Tables(0).Rows(scalarCount).Item("Meas_Loc_Id")
					MERow.Item("gmt_event") = localDate
					MERow.Item("ml_db_site") = AccessDs.Tables(0).Rows(scalarCount).Item("ml_db_site")
					MERow.Item("ml_db_id") = AccessDs.Tables(0).Rows(scalarCount).Item("ml_db_id")
					MERow.Item("ml_type_code") = AccessDs.Tables(0).Rows(scalarCount).Item("ml_type_code")
					MERow.Item("gmt_last_updated") = GMTDate
					MERow.Item("last_upd_db_site") = mGlobal_iSiteCode
					MERow.Item("last_upd_db_id") = mGlobal_iDbId
					MERow.Item("rstat_type_code") = 1
					sqlMeasEventDs.Tables(0).Rows.Add(MERow)
					
					Dim MEDataRow As DataRow
					MEDataRow = sqlSPRawDataDs.Tables(0).NewRow
					MEDataRow.Item("Meas_Loc_Site") = AccessDs.Tables(0).Rows(scalarCount).Item("Meas_Loc_Site")
					MEDataRow.Item("Meas_Loc_Id") = AccessDs.Tables(0).Rows(scalarCount).Item("Meas_Loc_Id")
					MEDataRow.Item("gmt_event") = localDate
					' ordering_seq is 1-based, following the waveform index.
					MEDataRow.Item("ordering_seq") = scalarCount + 1
					MEDataRow.Item("eu_db_site") = "0000000000000000"
					MEDataRow.Item("eu_db_id") = CInt(0)
					MEDataRow.Item("eu_type_code") = CInt(176) 'Machine Cycles for motor data
					MEDataRow.Item("off_units") = 0
					' Samples per waveform are INT_NUM_SAMP times 60, and max_units is that count
					' divided by SGL_SAMP_FREQ; e.g. 1024 at 2048 Hz gives 61440 samples and
					' max_units 30.
					MEDataRow.Item("max_units") = CDbl((sqlDS.Tables(0).Rows(0).Item("INT_NUM_SAMP") * 60) / sqlDS.Tables(0).Rows(0).Item("SGL_SAMP_FREQ"))
					MEDataRow.Item("number_of_samples") = sqlDS.Tables(0).Rows(0).Item("INT_NUM_SAMP") * 60
					MEDataRow.Item("x_eu_db_site") = "0000000000000000"
					MEDataRow.Item("x_eu_db_id") = CInt(0)
					MEDataRow.Item("x_eu_type_code") = CInt(30) 'Samples EU Code
					' byteArray is a class-level field that carries each waveform element into
					' raw_data.
					byteArray = Startup_Waveform(scalarCount)
					MEDataRow.Item("raw_data") = byteArray
					MEDataRow.Item("gmt_last_updated") = GMTDate
					MEDataRow.Item("last_upd_db_site") = mGlobal_iSiteCode
					MEDataRow.Item("last_upd_db_id") = mGlobal_iDbId
					MEDataRow.Item("rstat_type_code") = 1
					sqlSPRawDataDs.Tables(0).Rows.Add(MEDataRow)
					
				Next scalarCount
				
				Dim sqlCmdBuilderSP As New SqlCommandBuilder(sqlAdapterSP)
				
				'Update Database
				
				UpdateInOneTransaction(objSqlCmdBuilder, sqlMeasEventDs, "InsMeasEvent", sqlCmdBuilderSP, sqlSPRawDataDs, "InsSPRawData")
				sqlMeasEventDs.Dispose()
				sqlAdapter.Dispose()
				sqlSPRawDataDs.Dispose()
				sqlAdapterSP.Dispose()
				objSqlCmdBuilder.Dispose()
				sqlCmdBuilderSP.Dispose()
				
				' Records the test event only after the waveforms are saved, passing test type 12
				' and the section from the event row.
				InsertBelmemexTestEvent(AccessOleConnection, mGlobal_iSiteCode, AssetUUId, MachineNumber, ifilenum, MEventRow.Item("TestDateTime"), True, MEventRow.Item("belmemex_as_sect_id"), 12, 0, 0)
				
			End If
			
			Application.DoEvents()
			' True is also returned when there were no scalar locations or the blob was too short.
			InsertStartupTest = True
		Catch excep As Exception
			
			' Err describes the exception just caught; the log goes to file number ifilenum, which
			' must already be open.
			InsertStartupTest = False
			PrintLine(ifilenum, Now & vbCrLf & "Error Occurred In Function InsertStartupTest: " & Err.Description & vbCrLf & "Number: " & Err.Number & vbCrLf & "Source: " & Err.Source & vbCrLf & "Machine #: " & MachineNumber & vbCrLf)
			
		End Try
		
	End Function
	
End Class
