' Converts one bar-to-bar test from the Access source into SQL Server rows for two measurement
' locations: a velocity pass, then a BasedAmps pass. Each pass reads the test's point rows from
' Access, filtered by machine key, test time and measurement-location type code (192, then 60),
' and packs them through Raw2Base64. It then stages one meas_event row and one
' BelmeMex_sp_raw_data row per packed element in empty-schema datasets. The asset's measurement
' locations, ordered by ordering_seq, give their first row to the velocity pass and their second
' to the BasedAmps pass. Nothing reaches SQL Server until both passes are staged; any exception is
' logged to the open file ifilenum and yields False.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Xml
Imports Microsoft.VisualBasic.DateAndTime

Imports Microsoft.Win32

Partial Public Class clsconvert


	''' <summary>
	''' Converts one bar-to-bar test into two meas_event rows and two BelmeMex_sp_raw_data rows,
	''' velocity first and BasedAmps second, then records the test event. Returns True on success.
	''' On any exception it logs to ifilenum and returns False.
	''' </summary>
	Public Function InsertB2BTest(ByRef AccessOleConnection As OleDbConnection, ByRef MeasLocSite As String, ByVal MeasLocId As Integer, ByRef AssetOrgSite As String, ByRef AssetUUId As String, ByRef MachineNumber As String, ByRef AssetType As Short, ByVal ifilenum As Short, ByRef MEventRow As DataRow) As Boolean
		' Used exclusively for Pilot databases

		Dim cGMTNow As String = ""
		Dim cGMTEvent As String = ""
		Dim raw_data() As Object

		Dim iNumPts As Short

		Dim curCmdText As String
		Dim odaDynData As OleDbDataAdapter

		Dim DynDataDS As New DataSet
		Dim MeasLocDS As New DataSet

		Dim MeasEventDA As SqlDataAdapter
		Dim MeasEventDS As DataSet
		Dim MeasEventSCB As SqlCommandBuilder

		Dim SPRawDataDA As SqlDataAdapter
		Dim SPRawDataDS As DataSet
		Dim SPRawDataSCB As SqlCommandBuilder
		Dim MeasEventDataRow As DataRow
		Dim SPRawDataDataRow As DataRow '** B2BAmp

		Dim iPTax As Short
		Dim i As Short

		'...................................................................................................

		_progressFormInstance.lblProgress.Text = "Inserting Bar To Bar Test"
		' The label is set and the message loop pumped before the blocking queries, so the
		' progress form repaints while the conversion runs.
		Application.DoEvents()

		Try
			' One timestamp is taken up front, so every staged row of both tables carries the same
			' gmt_last_updated value.
			cGMTNow = clsUtil.GetNowGMT()

			' The local test time is converted to GMT, parsed back with CDate and reformatted with
			' FormatDate style 1. The resulting string becomes gmt_event on every row, which ties
			' the event rows to their raw-data rows.
			cGMTEvent = clsUtil.ConvertToGMT(CDate(MEventRow("TestDateTime")), Nothing)
			cGMTEvent = clsUtil.FormatDate(CDate(cGMTEvent), 1)

			' Create a Data Adapter for the Insert of the EVENT (meas_event)
			curCmdText = "select * from meas_event where 0 = 1"
			' The condition 0 = 1 matches no rows, so Fill loads only the column schema and leaves
			' an empty table whose NewRow has every meas_event column.
			MeasEventDA = New SqlDataAdapter(curCmdText, _sqlConnection)
			MeasEventDS = New DataSet
			MeasEventDA.Fill(MeasEventDS, "InsMeasEvent")

			' Create a Data Adapter for the Insert of the event data (BelmeMex_sp_raw_data)
			curCmdText = "select * from BelmeMex_sp_raw_data where 0 = 1"
			' The same empty-schema technique gives a template table for BelmeMex_sp_raw_data
			' rows.
			SPRawDataDA = New SqlDataAdapter(curCmdText, _sqlConnection)
			SPRawDataDS = New DataSet
			SPRawDataDA.Fill(SPRawDataDS, "InsSPRawData")

			'!!!!!!! Following ref_point_Info query is wrong -- Does not handle spalls properly !!!!!!!!!!!!!!!!!
			curCmdText = "SELECT [Bartest Data].Point, ref_belmemex_meas_loc.ml_db_site, ref_belmemex_meas_loc.ml_db_id, " & _
				"ref_belmemex_meas_loc.ml_type_code, conv_ref_point_info.eu_db_site, conv_ref_point_info.eu_db_id, " & _
				"conv_ref_point_info.eu_type_code, conv_ref_Sections.belmemex_as_sect_id " & _
				"FROM (conv_ref_point_info INNER JOIN (([" & mGlobal.mGlobal_sOrigDB & "].[Test Info] INNER JOIN conv_ref_Sections " & _
				"ON ([Test Info].MtrSection = conv_ref_Sections.wv_section) AND ([Test Info].[Test Type] = conv_ref_Sections.wv_test_type)) " & _
				"INNER JOIN [" & mGlobal.mGlobal_sOrigDB & "].[Bartest Data] ON ([Test Info].TestDateTime = [Bartest Data].TestDateTime) AND " & _
				"([Test Info].KeyVal = [Bartest Data].KeyVal)) ON (conv_ref_point_info.wv_test_type = conv_ref_Sections.wv_test_type) AND " & _
				"(conv_ref_point_info.wv_section = conv_ref_Sections.wv_section)) INNER JOIN ref_belmemex_meas_loc ON (conv_ref_point_info.belmemex_as_sect_id = " & _
				"ref_belmemex_meas_loc.belmemex_as_sect_id) AND (conv_ref_point_info.belmemex_mloc_id = ref_belmemex_meas_loc.belmemex_mloc_id) WHERE " & _
				"((([Test Info].KeyVal)=?) AND (([Test Info].TestDateTime)=#" & CDate(MEventRow("TestDateTime")).ToString("MM/dd/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "#)  " & _
				"AND ((conv_ref_point_info.point_type)='3') AND " & _
				"((conv_ref_Sections.test_type_id)=1) and ((ref_belmemex_meas_loc.ml_type_code)=192)) ORDER BY [Bartest Data].Point"
			' The test time is embedded as a Jet #...# literal in month-first order with the
			' invariant culture, so the machine's locale cannot change the separators. The query
			' selects only location type 192 rows, ordered by Point.
			odaDynData = New OleDbDataAdapter(curCmdText, AccessOleConnection)
			' OleDb binds the single positional ? to [Test Info].KeyVal. A Nothing machine number
			' is sent as an empty string, which then matches no rows.
			odaDynData.SelectCommand.Parameters.AddWithValue("?", If(MachineNumber, ""))
			odaDynData.Fill(DynDataDS, "DynData")

			' Rows are ordered by Point, so iPTax is the lowest point number. If the query returns
			' no rows, Rows(0) throws and control goes to the Catch block, so nothing is written.
			iPTax = CType(DynDataDS.Tables(0).Rows(0).Item("Point"), Short)
			' The row count is narrowed to Short. For example, rows with Points 5 through 44 give
			' iPTax 5 and iNumPts 40, and a count above 32767 overflows into the Catch block.
			iNumPts = CType(DynDataDS.Tables(0).Rows.Count, Short) ' rows

			' Add one record to MEAS_EVENT table (i.e. InsMeasEventDA)

			' Add associated records to BelmeMex_sp_raw_data table (i.e. InsSPRawDataDA)
			' (assuming that maximum of 3000 data points per datarow instance).

			' Retrieve and convert the Orientation Raw Data for Velocity and amplitude
			' For Bar to bar Multiple Records are required.

			curCmdText = "SELECT ref_belmemex_meas_loc.eu_db_site, ref_belmemex_meas_loc.eu_db_id, ref_belmemex_meas_loc.eu_type_code, " & _
			"ref_belmemex_meas_loc.ml_db_site, ref_belmemex_meas_loc.ml_db_id, ref_belmemex_meas_loc.ml_type_code, " & _
			"conv_ref_mlocs.meas_loc_id, conv_ref_mlocs.meas_loc_site, ref_belmemex_meas_loc.belmemex_ml_name " & _
			"FROM (ref_belmemex_meas_loc INNER JOIN conv_ref_mlocs ON " & _
				"(ref_belmemex_meas_loc.ml_type_code = conv_ref_mlocs.ml_type_code) AND " & _
				"(ref_belmemex_meas_loc.ml_db_id = conv_ref_mlocs.ml_db_id) AND " & _
				"(ref_belmemex_meas_loc.ml_db_site = conv_ref_mlocs.ml_db_site) AND " & _
				"(ref_belmemex_meas_loc.belmemex_as_sect_id = conv_ref_mlocs.section_id) AND " & _
				"(ref_belmemex_meas_loc.belmemex_mloc_id = conv_ref_mlocs.belmemex_mloc_id)) " & _
				"INNER JOIN conv_ref_point_info ON " & _
				"(ref_belmemex_meas_loc.belmemex_mloc_id = conv_ref_point_info.belmemex_mloc_id) AND " & _
				"(ref_belmemex_meas_loc.belmemex_as_sect_id = conv_ref_point_info.belmemex_as_sect_id) " & _
				" WHERE (((conv_ref_point_info.test_type_id)=1) AND " & _
				"((conv_ref_point_info.point_type)='3') AND ((conv_ref_mlocs.AssetId)=?)) ORDER BY conv_ref_point_info.ordering_seq"

			' The locations for the asset come back ordered by ordering_seq. Row 0 feeds the
			' velocity pass and row 1 the BasedAmps pass, so fewer than two rows makes the second
			' pass throw.
			odaDynData = New OleDbDataAdapter(curCmdText, AccessOleConnection)
			odaDynData.SelectCommand.Parameters.AddWithValue("?", If(AssetUUId, ""))
			odaDynData.Fill(MeasLocDS, "MeasLocs")

			' raw_data is reset to one element before Raw2Base64 fills it from the velocity rows.
			' The loop below then runs once for each element from 0 to UBound, so it makes at
			' least one pass.
			ReDim raw_data(0)
			Call Raw2Base64(DynDataDS, raw_data, False, False)

			For i = 0 To UBound(raw_data)

				MeasEventDataRow = MeasEventDS.Tables(0).NewRow
				' Each packed element yields one event row for the first ordered location. For
				' example, an upper bound of 1 stages two meas_event rows and two raw-data rows in
				' this pass.
				MeasEventDataRow.Item("Meas_Loc_Site") = MeasLocDS.Tables(0).Rows(0).Item("Meas_Loc_Site")
				MeasEventDataRow.Item("Meas_Loc_Id") = MeasLocDS.Tables(0).Rows(0).Item("Meas_Loc_Id")
				MeasEventDataRow.Item("gmt_event") = cGMTEvent
				' The ml_* identifiers are copied from the first Access row only, and each event
				' row of this pass reuses them.
				MeasEventDataRow.Item("ml_db_site") = DynDataDS.Tables(0).Rows(0).Item("ml_db_site")
				MeasEventDataRow.Item("ml_db_id") = DynDataDS.Tables(0).Rows(0).Item("ml_db_id")
				MeasEventDataRow.Item("ml_type_code") = DynDataDS.Tables(0).Rows(0).Item("ml_type_code")

				MeasEventDataRow.Item("gmt_last_updated") = cGMTNow
				MeasEventDataRow.Item("last_upd_db_site") = mGlobal.mGlobal_iSiteCode
				MeasEventDataRow.Item("last_upd_db_id") = mGlobal.mGlobal_iDbId
				MeasEventDataRow.Item("rstat_type_code") = 1
				MeasEventDS.Tables(0).Rows.Add(MeasEventDataRow)

				'inserts into BelmeMex_sp_raw_data table
				SPRawDataDataRow = SPRawDataDS.Tables(0).NewRow
				SPRawDataDataRow.Item("Meas_Loc_Site") = MeasLocDS.Tables(0).Rows(0).Item("Meas_Loc_Site")
				SPRawDataDataRow.Item("Meas_Loc_Id") = MeasLocDS.Tables(0).Rows(0).Item("Meas_Loc_Id")
				SPRawDataDataRow.Item("gmt_event") = cGMTEvent
				' Velocity raw rows take ordering_seq 1 and BasedAmps rows take 2. This lets the
				' two raw rows of one event time be told apart.
				SPRawDataDataRow.Item("ordering_seq") = 1

				' Engineering-unit keys are fixed literals rather than values from the query; only
				' eu_type_code separates velocity (2) from BasedAmps (190).
				SPRawDataDataRow.Item("eu_db_site") = "0000000000000000" 'EU_DB_SITE ' velocity
				SPRawDataDataRow.Item("eu_db_id") = 0
				SPRawDataDataRow.Item("eu_type_code") = 2 '  VEL

				SPRawDataDataRow.Item("off_units") = 0
				SPRawDataDataRow.Item("max_units") = iPTax  'Not sure if used???
				SPRawDataDataRow.Item("number_of_samples") = iNumPts

				SPRawDataDataRow.Item("x_eu_db_site") = "0000000000000000" 'EU_DB_SITE ' velocity
				SPRawDataDataRow.Item("x_eu_db_id") = 0
				SPRawDataDataRow.Item("x_eu_type_code") = 30 '  Time wave form ' added 5/14/2000

				' The element is cast to a byte array and stored as the raw_data blob. The cast
				' throws into the Catch block if the element holds another type.
				byteArray = CType(raw_data(i), Byte())
				SPRawDataDataRow.Item("raw_data") = byteArray

				SPRawDataDataRow.Item("gmt_last_updated") = cGMTNow
				SPRawDataDataRow.Item("last_upd_db_site") = mGlobal.mGlobal_iSiteCode
				SPRawDataDataRow.Item("last_upd_db_id") = mGlobal.mGlobal_iDbId
				SPRawDataDataRow.Item("rstat_type_code") = 1
				SPRawDataDS.Tables(0).Rows.Add(SPRawDataDataRow)
			Next i

			' Retrieve and convert the Orientation Raw Data for BasedAmps
			'  For amplitude only one process analysis row per record is required.
			DynDataDS = New DataSet

			' A new DataSet is created first, so this Fill builds a fresh DynData table rather
			' than adding rows to the velocity table. This query selects Result instead of Point
			' and filters on location type 60.
			curCmdText = "SELECT [Bartest Data].Result, " & _
								 "ref_belmemex_meas_loc.ml_db_site, " & _
								 "ref_belmemex_meas_loc.ml_db_id, " & _
								 "ref_belmemex_meas_loc.ml_type_code, " & _
								 "conv_ref_point_info.eu_db_site, " & _
								 "conv_ref_point_info.eu_db_id, " & _
								 "conv_ref_point_info.eu_type_code, " & _
								 "conv_ref_Sections.belmemex_as_sect_id " & _
					   "FROM (conv_ref_point_info INNER JOIN (([" & mGlobal.mGlobal_sOrigDB & "].[Test Info] INNER JOIN conv_ref_Sections " & _
																					  "ON ([Test Info].MtrSection = conv_ref_Sections.wv_section) AND ([Test Info].[Test Type] = conv_ref_Sections.wv_test_type)) " & _
																 "INNER JOIN [" & mGlobal.mGlobal_sOrigDB & "].[Bartest Data] ON ([Test Info].TestDateTime = [Bartest Data].TestDateTime) AND " & _
																																"([Test Info].KeyVal = [Bartest Data].KeyVal)) " & _
																				 "ON (conv_ref_point_info.wv_test_type = conv_ref_Sections.wv_test_type) AND " & _
																					"(conv_ref_point_info.wv_section = conv_ref_Sections.wv_section)) " & _
								   "INNER JOIN ref_belmemex_meas_loc ON " & _
																"(conv_ref_point_info.belmemex_as_sect_id = ref_belmemex_meas_loc.belmemex_as_sect_id) AND " & _
															  "(conv_ref_point_info.belmemex_mloc_id = ref_belmemex_meas_loc.belmemex_mloc_id) " & _
					   "WHERE ((([Test Info].KeyVal)=?) AND (([Test Info].TestDateTime)=#" & CDate(MEventRow("TestDateTime")).ToString("MM/dd/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "#)  AND " & _
												  "((conv_ref_point_info.point_type)='3') AND " & _
												"((conv_ref_Sections.test_type_id)=1) and ((ref_belmemex_meas_loc.ml_type_code)=60)) " & _
					 "ORDER BY [Bartest Data].Point"

			odaDynData = New OleDbDataAdapter(curCmdText, AccessOleConnection)
			odaDynData.SelectCommand.Parameters.AddWithValue("?", If(MachineNumber, ""))
			odaDynData.Fill(DynDataDS, "DynData")

			ReDim raw_data(0)
			Call Raw2Base64(DynDataDS, raw_data, False, False)

			For i = 0 To UBound(raw_data)

				MeasEventDataRow = MeasEventDS.Tables(0).NewRow
				' The BasedAmps pass uses the second ordered measurement location, so its rows
				' land under a different Meas_Loc_Site/Meas_Loc_Id pair than the velocity rows.
				MeasEventDataRow.Item("Meas_Loc_Site") = MeasLocDS.Tables(0).Rows(1).Item("Meas_Loc_Site")
				MeasEventDataRow.Item("Meas_Loc_Id") = MeasLocDS.Tables(0).Rows(1).Item("Meas_Loc_Id")
				MeasEventDataRow.Item("gmt_event") = cGMTEvent
				MeasEventDataRow.Item("ml_db_site") = DynDataDS.Tables(0).Rows(0).Item("ml_db_site")
				MeasEventDataRow.Item("ml_db_id") = DynDataDS.Tables(0).Rows(0).Item("ml_db_id")
				MeasEventDataRow.Item("ml_type_code") = DynDataDS.Tables(0).Rows(0).Item("ml_type_code")

				MeasEventDataRow.Item("gmt_last_updated") = cGMTNow
				MeasEventDataRow.Item("last_upd_db_site") = mGlobal.mGlobal_iSiteCode
				MeasEventDataRow.Item("last_upd_db_id") = mGlobal.mGlobal_iDbId
				MeasEventDataRow.Item("rstat_type_code") = 1
				MeasEventDS.Tables(0).Rows.Add(MeasEventDataRow)

				'inserts into BelmeMex_sp_raw_data table
				SPRawDataDataRow = SPRawDataDS.Tables(0).NewRow
				SPRawDataDataRow.Item("Meas_Loc_Site") = MeasLocDS.Tables(0).Rows(1).Item("Meas_Loc_Site")
				SPRawDataDataRow.Item("Meas_Loc_Id") = MeasLocDS.Tables(0).Rows(1).Item("Meas_Loc_Id")
				SPRawDataDataRow.Item("gmt_event") = cGMTEvent
				SPRawDataDataRow.Item("ordering_seq") = 2   '!!!! Changed 4/26/2013 !!!!!!!! For BT data formatting

				SPRawDataDataRow.Item("eu_db_site") = "0000000000000000" 'EUs not yet defined
				SPRawDataDataRow.Item("eu_db_id") = 0
				SPRawDataDataRow.Item("eu_type_code") = 190 '  BasedAmps

				SPRawDataDataRow.Item("off_units") = 0
				' max_units and number_of_samples reuse iPTax and iNumPts from the velocity query;
				' the BasedAmps rows are not recounted.
				SPRawDataDataRow.Item("max_units") = iPTax
				SPRawDataDataRow.Item("number_of_samples") = iNumPts

				SPRawDataDataRow.Item("x_eu_db_site") = "0000000000000000" 'EU_DB_SITE ' velocity
				SPRawDataDataRow.Item("x_eu_db_id") = 0
				SPRawDataDataRow.Item("x_eu_type_code") = 30 '  Time wave form ' added 5/14/2000

				byteArray = CType(raw_data(i), Byte())
				SPRawDataDataRow.Item("raw_data") = byteArray

				SPRawDataDataRow.Item("gmt_last_updated") = cGMTNow
				SPRawDataDataRow.Item("last_upd_db_site") = mGlobal.mGlobal_iSiteCode
				SPRawDataDataRow.Item("last_upd_db_id") = mGlobal.mGlobal_iDbId
				SPRawDataDataRow.Item("rstat_type_code") = 1
				SPRawDataDS.Tables(0).Rows.Add(SPRawDataDataRow)
			Next i

			' Each builder derives INSERT commands from its adapter's select text. Every staged
			' row is in the Added state, so Update issues only inserts.
			MeasEventSCB = New SqlCommandBuilder(MeasEventDA)
			SPRawDataSCB = New SqlCommandBuilder(SPRawDataDA)

			' Event rows are written before raw-data rows. One transaction spans the two calls, so
			' if the second Update fails, no meas_event rows stay written.
			UpdateInOneTransaction(MeasEventSCB, MeasEventDS, "InsMeasEvent", SPRawDataSCB, SPRawDataDS, "InsSPRawData")

			' Everything has been written by this point, so the datasets, adapters and builders
			' are released before the test event is recorded.
			MeasEventDS.Dispose()
			MeasEventDA.Dispose()
			SPRawDataDS.Dispose()
			SPRawDataDA.Dispose()
			MeasEventSCB.Dispose()
			SPRawDataSCB.Dispose()

			' The test event is recorded only after both tables have been written. It uses the
			' Access connection, the source row's TestDateTime and belmemex_as_sect_id, and the
			' global site code.
			Call InsertBelmemexTestEvent(AccessOleConnection, mGlobal.mGlobal_iSiteCode, AssetUUId, MachineNumber, ifilenum, MEventRow("TestDateTime"), True, MEventRow("belmemex_as_sect_id"), 1, 0, 0)
			Application.DoEvents()

			' Setting the function name's value and exiting returns True to the caller.
			InsertB2BTest = True
			Exit Function

		Catch ex As Exception
			InsertB2BTest = False

            ' PrintLine writes to file number ifilenum, so the caller must already have that file
            ' open. The entry holds the time, the error details and the machine number, so the
            ' failing test can be traced.
            PrintLine(ifilenum, Now & vbNewLine & _
                  "Error Occurred In Function InsertB2BTest: " & Err.Description & vbNewLine & "Number: " & _
                  Err.Number & vbNewLine & "Source: " & Err.Source & vbNewLine & "Machine #: " & MachineNumber & vbNewLine)
            Exit Function
        End Try

    End Function

End Class
