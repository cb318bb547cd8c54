' Converts one step-voltage test from the source Access data into SQL Server measurement rows.
' Location mappings come from conv_ref_mlocs joined to conv_ref_point_info. Samples come from
' StepV Testdata joined to Test Info, keyed by machine number and test time. The code builds two
' meas_event rows, each paired with a BelmeMex_sp_raw_data row: ordering_seq 2 holds the full
' encoded sample set, and ordering_seq 1 holds one result per point. Both tables are written in
' one transaction. Only after that is the test event recorded with InsertBelmemexTestEvent. Any
' exception is logged to the open file ifilenum, and the function then returns False.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Windows.Forms

Partial Public Class clsconvert

	''' <summary>
	''' Returns True once both tables and the test event are written. The caller must pass an open
	''' AccessOleConnection that can reach the mGlobal_sOrigDB tables, and a MEventRow that has
	''' TestDateTime and belmemex_as_sect_id.
	''' </summary>
	Public Function InsertStepVTest(ByRef AccessOleConnection As System.Data.OleDb.OleDbConnection, ByRef MeasLocSite As String, ByVal MeasLocId As Integer, ByRef AssetOrgSite As String, ByRef AssetUUId As String, ByRef MachineNumber As String, ByRef AssetType As Short, ByVal ifilenum As Short,ByRef MEventRow AS DataRow) As Boolean

        Dim gmt_time As String = ""
        Dim gmt_event_time As String = ""
        Dim raw_data_array() As Object
        Dim ipoint As Short
        Dim ipoint_prev As Short
        Dim iinterval_prev As Short
        Dim sinterval As Single
        Dim dataarray() As Double
        Dim sOffset As Single
        Dim sMaxUnits As Single
        Dim sSQL As String
        Dim sspdmaDataset As New DataSet
        Dim smeasdataset As New DataSet

        ' DoEvents lets the progress label repaint before the long run of queries and updates.
        _progressFormInstance.lblProgress.Text = "Inserting Step Voltage Test"
        System.Windows.Forms.Application.DoEvents()
        Try

            gmt_time = clsUtil.GetNowGMT()
            ' The single gmt_event_time is stamped on all four inserted rows, so each event
            ' matches its raw-data rows by location and time.
            gmt_event_time = clsUtil.ConvertToGMT(MEventRow("TestDateTime"))
            gmt_event_time = clsUtil.FormatDate(gmt_event_time, 9)
            ' The charge current location for the section. Only its first row is read later, so an
            ' empty result throws at Rows(0) and lands in the Catch.
            sSQL = " SELECT conv_ref_mlocs.AssetId, " & _
                    "conv_ref_mlocs.belmemex_mloc_id, " & _
                    "conv_ref_mlocs.meas_loc_id, " & _
                    "conv_ref_mlocs.ml_db_site, " & _
                    "conv_ref_mlocs.ml_db_id, " & _
                    "conv_ref_mlocs.ml_type_code, " & _
                    "conv_ref_mlocs.meas_loc_site, " & _
                    "conv_ref_point_info.eu_db_site, " & _
                    "conv_ref_point_info.eu_db_id, " & _
                    "conv_ref_point_info.eu_type_code " & _
                    "FROM conv_ref_mlocs " & _
                    "INNER JOIN conv_ref_point_info " & _
                    "ON (conv_ref_mlocs.section_id = conv_ref_point_info.belmemex_as_sect_id) " & _
                    "AND (conv_ref_mlocs.belmemex_mloc_id = conv_ref_point_info.belmemex_mloc_id) " & _
                    "Where (((conv_ref_mlocs.section_id) = ?" & _
                    ") And ((conv_ref_point_info.test_type_id) = 9) And ((conv_ref_point_info.point_type) = " & _
                    "'3')) AND ((conv_ref_point_info.point_name like 'Charge Current, Lead To Ground%')) " & _
                    " ORDER BY conv_ref_point_info.ordering_seq"
            Dim mCmd As New System.Data.OleDb.OleDbDataAdapter(sSQL, AccessOleConnection)
            ' OleDb binds "?" markers by position, so parameters must be added in the order the
            ' markers appear.
            mCmd.SelectCommand.Parameters.AddWithValue("?", MEventRow("belmemex_as_sect_id"))
            mCmd.Fill(smeasdataset, "MeasLocs")


            sSQL = "SELECT distinct ([StepV Testdata].Point) " & _
                      "FROM [" & mGlobal_sOrigDB & "].[StepV Testdata]" & _
              " WHERE (([StepV Testdata].KeyVal)=?" & _
                ") AND (([StepV Testdata].TestDateTime)=?)"
            mCmd = New System.Data.OleDb.OleDbDataAdapter(sSQL, AccessOleConnection)
            ' Nothing is replaced by an empty string, so the parameter always has a value. KeyVal
            ' is added first, then TestDateTime, which is the order of the markers.
            mCmd.SelectCommand.Parameters.AddWithValue("?", If(MachineNumber, ""))
            mCmd.SelectCommand.Parameters.Add("?", System.Data.OleDb.OleDbType.Date).Value = CDate(MEventRow("TestDateTime"))
            mCmd.Fill(sspdmaDataset, "DynData")

            Dim NumberOfPoints As Short
            ' The count of distinct Point values sets how many 12-row blocks the loop below reads.
            NumberOfPoints = sspdmaDataset.Tables(0).Rows.Count
            ' A fresh DataSet makes the next Fill land alone in Tables(0), rather than being
            ' merged into the existing "DynData" table.
            sspdmaDataset = New DataSet
            ' Rows come out grouped by Point, and within each Point by descending Interval. So the
            ' first row of each 12-row block holds that point's largest Interval.
            sSQL = "SELECT [StepV Testdata].Result, " & _
                        "[StepV Testdata].Point, " & _
                        "[Interval], " & _
                        "[StepVIncrement] " & _
                        "FROM ([" & mGlobal_sOrigDB & "].[Test Info] INNER JOIN " & _
                        "conv_ref_Sections ON " & _
                        "([Test Info].[Test Type] = conv_ref_Sections.wv_test_type) AND " & _
                        "([Test Info].MtrSection = conv_ref_Sections.wv_section)) INNER JOIN " & _
                        "[" & mGlobal_sOrigDB & "].[StepV Testdata] ON " & ""
            sSQL = sSQL & "([Test Info].TestDateTime = [StepV Testdata].TestDateTime) AND " & _
                    "([Test Info].KeyVal = [StepV Testdata].KeyVal) " & _
                    "WHERE ((([Test Info].KeyVal)=?) AND " & _
                    "(([Test Info].TestDateTime)=?) " & _
                    "AND ((conv_ref_Sections.test_type_id)=9)) " & _
                    "ORDER BY [StepV Testdata].Point, [Interval] DESC"

            mCmd = New System.Data.OleDb.OleDbDataAdapter(sSQL, AccessOleConnection)
            mCmd.SelectCommand.Parameters.AddWithValue("?", If(MachineNumber, ""))
            mCmd.SelectCommand.Parameters.Add("?", System.Data.OleDb.OleDbType.Date).Value = CDate(MEventRow("TestDateTime"))
            mCmd.Fill(sspdmaDataset, "DynData")

            sinterval = sspdmaDataset.Tables(0).Rows(0).Item("StepVIncrement")
            ' One slot more than there are points, as Raw2Base64 encodes all slots but the last.
            ReDim dataarray(NumberOfPoints)

            ' The code assumes exactly 12 rows per point. For example, with 4 points and 48 rows,
            ' rows 0, 12, 24 and 36 are read. If there are fewer rows, Rows(ipoint * 12) throws
            ' and the Catch returns False.
            For ipoint = 0 To NumberOfPoints - 1
                'sOffset is (first point)
                If ipoint = 0 Then
                    ' sOffset is the lowest Point, because Point sorts ascending. It later becomes
                    ' off_units of the ordering_seq 1 row.
                    sOffset = sspdmaDataset.Tables(0).Rows(ipoint * 12).Item("Point")
                ElseIf ipoint = 1 Then
                    'sinterval is (second point) - (first point)
                    sMaxUnits = sspdmaDataset.Tables(0).Rows(ipoint * 12).Item("Point")
                End If
                ' Each slot takes the Result at the point's largest Interval, which is the row the
                ' descending sort puts first in its block.
                dataarray(ipoint) = sspdmaDataset.Tables(0).Rows(ipoint * 12).Item("Result")
                iinterval_prev = sspdmaDataset.Tables(0).Rows(ipoint * 12).Item("Point")
                ' After the loop this holds the last point's largest Interval. For example,
                ' intervals 5 to 60 leave 60, which later sets max_units and number_of_samples.
                ipoint_prev = sspdmaDataset.Tables(0).Rows(ipoint * 12).Item("Interval")
            Next
            sspdmaDataset = New DataSet
            ' This is the same query with Interval ascending. The whole row set in this order is
            ' what Raw2Base64 encodes for the ordering_seq 2 row.
            sSQL = "SELECT [StepV Testdata].Result, " & _
                       "[StepV Testdata].Point, " & _
                       "[Interval], " & _
                       "[StepVIncrement] " & _
                       "FROM ([" & mGlobal_sOrigDB & "].[Test Info] INNER JOIN " & _
                       "conv_ref_Sections ON " & _
                       "([Test Info].[Test Type] = conv_ref_Sections.wv_test_type) AND " & _
                       "([Test Info].MtrSection = conv_ref_Sections.wv_section)) INNER JOIN " & _
                       "[" & mGlobal_sOrigDB & "].[StepV Testdata] ON " & ""
            sSQL = sSQL & "([Test Info].TestDateTime = [StepV Testdata].TestDateTime) AND " & _
                    "([Test Info].KeyVal = [StepV Testdata].KeyVal) " & _
                    "WHERE ((([Test Info].KeyVal)=?) AND " & _
                    "(([Test Info].TestDateTime)=?) " & _
                    "AND ((conv_ref_Sections.test_type_id)=9)) " & _
                    "ORDER BY [StepV Testdata].Point, [Interval]"

            mCmd = New System.Data.OleDb.OleDbDataAdapter(sSQL, AccessOleConnection)
            mCmd.SelectCommand.Parameters.AddWithValue("?", If(MachineNumber, ""))
            mCmd.SelectCommand.Parameters.Add("?", System.Data.OleDb.OleDbType.Date).Value = CDate(MEventRow("TestDateTime"))
            mCmd.Fill(sspdmaDataset, "DynData")

            ReDim raw_data_array(0)
            ' raw_data_array is resized to one slot first, because only element 0 is read back as
            ' the encoded bytes.
            Call Raw2Base64(sspdmaDataset, raw_data_array, False, False)

            Dim sSQLMeasLoc2 As String
            Dim MeasEventDataAdapter2 As SqlDataAdapter
            Dim MeasEventDataSet2 As DataSet

            ' "0 = 1" returns no rows but loads the table schema. NewRow then gets every column,
            ' and SqlCommandBuilder can derive the INSERT from this SELECT.
            sSQLMeasLoc2 = "select * from meas_event where 0 = 1"
            MeasEventDataAdapter2 = New SqlDataAdapter(sSQLMeasLoc2, _sqlConnection)
            MeasEventDataSet2 = New DataSet
            MeasEventDataAdapter2.Fill(MeasEventDataSet2, "InsMeasEvent")

            Dim sSQLSPRaw2 As String
            Dim SPDataAdapter2 As SqlDataAdapter
            Dim SPDataSet2 As DataSet

            ' Same schema-only load for the raw-data table, using the same shared _sqlConnection.
            sSQLSPRaw2 = "select * from BelmeMex_sp_raw_data where 0 = 1"
            SPDataAdapter2 = New SqlDataAdapter(sSQLSPRaw2, _sqlConnection)
            SPDataSet2 = New DataSet
            SPDataAdapter2.Fill(SPDataSet2, "InsSPRawData")

            'Insert parent event
            Dim BckgRowMEvt2 As DataRow
            ' Location fields come from the charge current mapping row that was loaded first.
            BckgRowMEvt2 = MeasEventDataSet2.Tables(0).NewRow
            BckgRowMEvt2.Item("Meas_Loc_Site") = smeasdataset.Tables(0).Rows(0).Item("Meas_Loc_Site")
            BckgRowMEvt2.Item("Meas_Loc_Id") = smeasdataset.Tables(0).Rows(0).Item("Meas_Loc_Id")
            BckgRowMEvt2.Item("gmt_event") = gmt_event_time '3.2.4
            BckgRowMEvt2.Item("ml_db_site") = smeasdataset.Tables(0).Rows(0).Item("ml_db_site")
            BckgRowMEvt2.Item("ml_db_id") = smeasdataset.Tables(0).Rows(0).Item("ml_db_id")
            BckgRowMEvt2.Item("ml_type_code") = smeasdataset.Tables(0).Rows(0).Item("ml_type_code")
            BckgRowMEvt2.Item("gmt_last_updated") = gmt_time
            BckgRowMEvt2.Item("last_upd_db_site") = mGlobal_iSiteCode
            BckgRowMEvt2.Item("last_upd_db_id") = mGlobal_iDbId
            ' Rows are only staged in the DataSet here. Nothing reaches SQL Server until
            ' UpdateInOneTransaction runs.
            BckgRowMEvt2.Item("rstat_type_code") = 1

            MeasEventDataSet2.Tables(0).Rows.Add(BckgRowMEvt2)

            Dim BckgRowSP As DataRow
            BckgRowSP = SPDataSet2.Tables(0).NewRow
            BckgRowSP.Item("Meas_Loc_Site") = smeasdataset.Tables(0).Rows(0).Item("Meas_Loc_Site")
            BckgRowSP.Item("Meas_Loc_Id") = smeasdataset.Tables(0).Rows(0).Item("Meas_Loc_Id")
            BckgRowSP.Item("gmt_event") = gmt_event_time '3.2.4
            ' ordering_seq 2 marks the full sample set. The per-point set written later uses 1.
            BckgRowSP.Item("ordering_seq") = 2
            BckgRowSP.Item("eu_db_site") = "0000000000000000"
            BckgRowSP.Item("eu_db_id") = 0
            BckgRowSP.Item("eu_type_code") = 358
            ' With off_units 5 and max_units set to the largest Interval, the sample count is that
            ' Interval divided by 5. For example, 60 / 5 gives 12.
            BckgRowSP.Item("off_units") = 5
            BckgRowSP.Item("max_units") = ipoint_prev
            ' Option Strict Off lets this division result be stored without an explicit
            ' conversion.
            BckgRowSP.Item("number_of_samples") = ipoint_prev / 5
            BckgRowSP.Item("x_eu_db_site") = "0000000000000000"
            BckgRowSP.Item("x_eu_db_id") = 0
            BckgRowSP.Item("x_eu_type_code") = 30
            '3.2.10.7
            byteArray = raw_data_array(0)
            ' byteArray carries element 0 of raw_data_array, the encoded bytes, into the column.
            BckgRowSP.Item("raw_data") = byteArray
            BckgRowSP.Item("gmt_last_updated") = gmt_time
            BckgRowSP.Item("last_upd_db_site") = mGlobal_iSiteCode
            BckgRowSP.Item("last_upd_db_id") = mGlobal_iDbId
            BckgRowSP.Item("rstat_type_code") = 1

            SPDataSet2.Tables(0).Rows.Add(BckgRowSP)

            ' The DataSet is reset so Tables(0) holds only the charge voltage location rows. The
            ' second event row takes its location from them.
            smeasdataset = New DataSet
            sSQL = " SELECT conv_ref_mlocs.AssetId, " & _
                    "conv_ref_mlocs.belmemex_mloc_id, " & _
                    "conv_ref_mlocs.meas_loc_id, " & _
                    "conv_ref_mlocs.ml_db_site, " & _
                    "conv_ref_mlocs.ml_db_id, " & _
                    "conv_ref_mlocs.ml_type_code, " & _
                    "conv_ref_mlocs.meas_loc_site, " & _
                    "conv_ref_point_info.eu_db_site, " & _
                    "conv_ref_point_info.eu_db_id, " & _
                    "conv_ref_point_info.eu_type_code " & _
                    "FROM conv_ref_mlocs " & _
                    "INNER JOIN conv_ref_point_info " & _
                    "ON (conv_ref_mlocs.section_id = conv_ref_point_info.belmemex_as_sect_id) " & _
                    "AND (conv_ref_mlocs.belmemex_mloc_id = conv_ref_point_info.belmemex_mloc_id) " & _
                    "Where (((conv_ref_mlocs.section_id) = ?" & _
                    ") And ((conv_ref_point_info.test_type_id) = 9) And ((conv_ref_point_info.point_type) = " & _
                    "'3')) AND ((conv_ref_point_info.point_name like 'Charge Voltage Current, Lead To Ground%'))"
            ' The section id is bound again because this is a new adapter with its own parameter
            ' list.
            mCmd = New System.Data.OleDb.OleDbDataAdapter(sSQL, AccessOleConnection)
            mCmd.SelectCommand.Parameters.AddWithValue("?", MEventRow("belmemex_as_sect_id"))
            mCmd.Fill(smeasdataset, "MeasLocs")
            NumberOfPoints = 0
            Dim iRow As Integer = 0
            ' Rows are now ascending, so iinterval_prev ends as the largest Point value.
            ' NumberOfPoints starts at 0 and adds one per full block of 12. For example, 48 rows
            ' give 4, and 50 rows also give 4, because the trailing partial block is not counted.
            For iRow = 0 To sspdmaDataset.Tables(0).Rows.Count - 1 Step 12
                ' sspdmaDataset still holds the ascending-Interval rows here, and stepping by 12
                ' reads the first row of each block.
                iinterval_prev = sspdmaDataset.Tables(0).Rows(iRow).Item("Point")
                If Not iRow > (sspdmaDataset.Tables(0).Rows.Count - 12) Then NumberOfPoints = NumberOfPoints + 1
            Next
            sinterval = sMaxUnits - sOffset
            ReDim raw_data_array(0)
            ' This call encodes dataarray, the one-result-per-point values from the descending
            ' pass, so this second raw-data row carries a different series from the first.
            Call Raw2Base64(dataarray, raw_data_array)

            Dim BckgRowMEvt As DataRow
            BckgRowMEvt = MeasEventDataSet2.Tables(0).NewRow
            ' The location now comes from the charge voltage mapping, so this event is a different
            ' measurement location from the first one.
            BckgRowMEvt.Item("Meas_Loc_Site") = smeasdataset.Tables(0).Rows(0).Item("Meas_Loc_Site")
            BckgRowMEvt.Item("Meas_Loc_Id") = smeasdataset.Tables(0).Rows(0).Item("Meas_Loc_Id")
            BckgRowMEvt.Item("gmt_event") = gmt_event_time '3.2.4
            BckgRowMEvt.Item("ml_db_site") = smeasdataset.Tables(0).Rows(0).Item("ml_db_site")
            BckgRowMEvt.Item("ml_db_id") = smeasdataset.Tables(0).Rows(0).Item("ml_db_id")
            BckgRowMEvt.Item("ml_type_code") = smeasdataset.Tables(0).Rows(0).Item("ml_type_code")
            BckgRowMEvt.Item("gmt_last_updated") = gmt_time
            BckgRowMEvt.Item("last_upd_db_site") = mGlobal_iSiteCode
            BckgRowMEvt.Item("last_upd_db_id") = mGlobal_iDbId
            BckgRowMEvt.Item("rstat_type_code") = 1

            MeasEventDataSet2.Tables(0).Rows.Add(BckgRowMEvt)

            BckgRowSP = SPDataSet2.Tables(0).NewRow
            BckgRowSP.Item("Meas_Loc_Site") = smeasdataset.Tables(0).Rows(0).Item("Meas_Loc_Site")
            BckgRowSP.Item("Meas_Loc_Id") = smeasdataset.Tables(0).Rows(0).Item("Meas_Loc_Id")
            BckgRowSP.Item("gmt_event") = gmt_event_time '3.2.4
            ' ordering_seq 1 identifies the per-point series, next to the ordering_seq 2 full
            ' sample set.
            BckgRowSP.Item("ordering_seq") = 1
            BckgRowSP.Item("eu_db_site") = "0000000000000000"
            BckgRowSP.Item("eu_db_id") = 0
            BckgRowSP.Item("eu_type_code") = 358
            BckgRowSP.Item("x_eu_db_site") = "0000000000000000"
            BckgRowSP.Item("x_eu_db_id") = 0
            BckgRowSP.Item("x_eu_type_code") = 243
            ' The x-axis runs from the lowest Point (sOffset) to the highest (iinterval_prev),
            ' across NumberOfPoints samples.
            BckgRowSP.Item("off_units") = sOffset
            BckgRowSP.Item("max_units") = iinterval_prev
            ' The full-block count from the loop above is written as the sample count.
            BckgRowSP.Item("number_of_samples") = NumberOfPoints
            '3.2.10.7
            byteArray = raw_data_array(0)
            BckgRowSP.Item("raw_data") = byteArray
            BckgRowSP.Item("gmt_last_updated") = gmt_time
            BckgRowSP.Item("last_upd_db_site") = mGlobal_iSiteCode
            BckgRowSP.Item("last_upd_db_id") = mGlobal_iDbId
            BckgRowSP.Item("rstat_type_code") = 1

            SPDataSet2.Tables(0).Rows.Add(BckgRowSP)

            ' The command builders generate INSERT commands from each adapter's SELECT. They must
            ' exist before the update so the added rows can be written.
            Dim MeasCB2 As New SqlCommandBuilder(MeasEventDataAdapter2)
            Dim SPCB2 As New SqlCommandBuilder(SPDataAdapter2)
            ' Events are written before their raw-data rows, which share the same location and
            ' gmt_event. One transaction spans the two updates, so if the second one throws, no
            ' events stay written.
            UpdateInOneTransaction(MeasCB2, MeasEventDataSet2, "InsMeasEvent", SPCB2, SPDataSet2, "InsSPRawData")

            ' These disposals run only on the success path. When an exception occurs, control goes
            ' straight to the Catch.
            MeasEventDataSet2.Dispose()
            MeasEventDataAdapter2.Dispose()
            SPDataSet2.Dispose()
            SPDataAdapter2.Dispose()
            MeasCB2.Dispose()
            SPCB2.Dispose()

            ' This runs after the transaction, so a test event is recorded only if both table
            ' updates completed. The argument 9 matches the test_type_id filter used in every
            ' query above.
            InsertBelmemexTestEvent(AccessOleConnection, mGlobal_iSiteCode, AssetUUId, MachineNumber, ifilenum, MEventRow("TestDateTime"), True, MEventRow("belmemex_as_sect_id"), 9, 0, 0)

            sspdmaDataset.Dispose()
            smeasdataset.Dispose()

            System.Windows.Forms.Application.DoEvents()

            Return True
        Catch excep As Exception
            ' Setting the function name sets the return value without leaving the Catch, so the
            ' log line below still runs.
            InsertStepVTest = False
            ' VB's Err object reflects the caught exception, so its description, number and source
            ' are logged alongside the machine number and test time.
            PrintLine(ifilenum, VB.Now & vbCrLf & "Error Occurred In Function InsertStepVTest: " _
            & Err.Description & vbCrLf & _
            "Number: " & Err.Number & vbCrLf & _
            "Source: " & Err.Source & vbCrLf & _
            "Machine #: " & MachineNumber & _
            "Test DateTime: " & MEventRow("TestDateTime") & vbCrLf)
        End Try

    End Function

End Class
