' Converts one sync-test event from an Access source into SQL Server rows. InsertSyncTest first
' reads the sync-test measurement locations for the event's section, then reads the test's point
' results and picks one technology code for the whole test. It then builds MEAS_EVENT and
' MEVENT_NUM_DATA rows in memory, handing results that match exception or over-range patterns to
' InsertException or InsertOverrange instead. Location rows and result rows are paired by
' position, which is why both queries order by ordering_seq. The built rows go to
' UpdateInOneTransaction, then InsertBelmemexTestEvent is called; any error is logged to file
' number ifilenum and the method returns False.
Imports System.Data.OleDb
Imports System.Data.SqlClient

Partial Public Class clsconvert

#Region " VARIABLES "

#End Region

    ''' <summary>
    ''' MEventRow must carry TestDateTime and belmemex_as_sect_id. Returns True when the work
    ''' completes, including when the section has no sync-test locations, and False when anything
    ''' throws.
    ''' </summary>
    Public Function InsertSyncTest(ByRef AccessOleConnection As OleDbConnection, ByRef MeasLocSite As String, ByVal MeasLocId As Integer, ByRef AssetOrgSite As String, ByRef AssetUUId As String, ByRef MachineNumber As String, ByRef AssetType As Short, ByVal ifilenum As Short, ByRef MEventRow As DataRow) As Boolean
        Dim ConvDateTime As String = ""
        Dim GMTEvent As String = ""
        ' TstTypeCode starts at 0 and keeps that value if no rule in the classification loop
        ' matches any row.
        Dim TecCode, TstTypeCode As Short
        Dim SqlStr As String
        Dim SQL As String
        Dim Temp As Short
        Dim MeasLocDataSet As New DataSet
        Dim MeasEventDataSet As New DataSet
        Dim OverRangeDataSet As New DataSet
        Dim MeasRow As DataRow
        Dim MeasDataAdapter As OleDbDataAdapter
        Dim ExCommand As SqlDataAdapter
        Dim ExDataSet As DataSet
        Dim InCommand As SqlDataAdapter
        Dim InDataSet As DataSet
        Dim cnt As Integer
        Dim ExCB As SqlCommandBuilder
        Dim InCB As SqlCommandBuilder
       
        Try

            ' DoEvents lets the progress label repaint before the long-running queries start.
            _progressFormInstance.lblProgress.Text = "Inserting Sync Test"
            Application.DoEvents()

            ' ConvDateTime stamps gmt_last_updated on every new row, while GMTEvent is the test's
            ' own time converted and reformatted to serve as gmt_event.
            ConvDateTime = clsUtil.GetNowGMT()
            GMTEvent = clsUtil.ConvertToGMT(MEventRow("TestDateTime"))
            GMTEvent = clsUtil.FormatDate(GMTEvent, clsUtil.DateFormats.PRECEDENCE)

            SQL = "SELECT conv_ref_mlocs.AssetId, conv_ref_mlocs.belmemex_mloc_id, " & _
                "conv_ref_mlocs.meas_loc_id, conv_ref_mlocs.ml_db_site, " & _
                "conv_ref_mlocs.ml_db_id, conv_ref_mlocs.ml_type_code, " & _
                "conv_ref_mlocs.meas_loc_site, " & _
                "conv_ref_point_info.point_type " & _
                "FROM conv_ref_mlocs INNER JOIN conv_ref_point_info " & _
                "ON (conv_ref_mlocs.section_id = conv_ref_point_info.belmemex_as_sect_id) " & _
                "AND (conv_ref_mlocs.belmemex_mloc_id = conv_ref_point_info.belmemex_mloc_id) " & _
                "Where (((conv_ref_point_info.test_type_id) = 6)  AND " & _
                "conv_ref_point_info.belmemex_as_sect_id = ? AND" & _
                "((conv_ref_point_info.point_type) = '1')) " &
                "ORDER BY conv_ref_point_info.ordering_seq"

            MeasDataAdapter = New OleDbDataAdapter(SQL, AccessOleConnection)
            ' OleDb binds '?' placeholders by position, so this single value fills the section-id
            ' placeholder whatever its name.
            MeasDataAdapter.SelectCommand.Parameters.AddWithValue("@SectId", MEventRow("belmemex_as_sect_id"))
            MeasDataAdapter.Fill(MeasLocDataSet, "MeasLocs")

            ' When no locations match, nothing is written and InsertBelmemexTestEvent is skipped.
            If MeasLocDataSet.Tables(0).Rows.Count > 0 Then
                SQL = "SELECT [Test Data].Point, [Test Data].Result, " & _
                      "conv_ref_point_info.eu_db_site, " & _
                      "conv_ref_point_info.eu_db_id, " & _
                      "conv_ref_point_info.eu_type_code, " & _
                      "conv_ref_point_info.belmemex_mloc_id, " & _
                      "conv_ref_point_info.belmemex_as_sect_id, " & _
                      "[Test Info].Temperature, [Test Info].Voltage, " & _
                      "[Test Info].TestDateTime, [Test Info].Freq, " & _
                      "[Test Info].[Tester ID] " & _
                      "FROM [" & mGlobal_sOrigDB & "].[Test Info] INNER JOIN ([" & mGlobal_sOrigDB & "].[Test Data] " & _
                      "INNER JOIN conv_ref_point_info ON [Test Data].Point = " & _
                      "conv_ref_point_info.point_name) ON ([Test Info].TestDateTime = " & _
                      "[Test Data].TestDateTime) AND ([Test Info].KeyVal = [Test Data].KeyVal) " & _
                      "AND ([Test Info].[Test Type] = conv_ref_point_info.wv_test_type) " & _
                      "AND ([Test Info].MtrSection = conv_ref_point_info.wv_section) " & _
                      "WHERE ((([Test Data].KeyVal)=?) AND " & _
                      "(([Test Data].TestDateTime)=?)) " &
                      "ORDER BY conv_ref_point_info.ordering_seq"

                MeasDataAdapter = New OleDbDataAdapter(SQL, AccessOleConnection)
                ' The order of these two Add calls must match the order of the '?' placeholders:
                ' KeyVal first, then TestDateTime.
                MeasDataAdapter.SelectCommand.Parameters.AddWithValue("@KeyVal", MachineNumber)
                MeasDataAdapter.SelectCommand.Parameters.Add("@TestDateTime", OleDbType.Date).Value = MEventRow("TestDateTime")
                ' Temperature is read from the first result row, so an empty result set throws
                ' here and the method returns False through the Catch.
                MeasDataAdapter.Fill(MeasEventDataSet, "MeasEventData")

                'get the temperature from the measevent table
                Temp = CShort(MeasEventDataSet.Tables(0).Rows(0)("Temperature"))

                'get the data portion of the test
                For Each MeasRow In MeasEventDataSet.Tables(0).Rows
                    ' For points A and B, the first sentinel match sets the code and ends the
                    ' loop, so later rows are never looked at. An A or B row with an ordinary
                    ' result leaves the code unchanged and the loop goes on. For example, point B
                    ' with Result -300 sets 3 and stops.
                    If (MeasRow("point") = "B") Or (MeasRow("point") = "A") Then
                        If MeasRow("Result") = -9998 Then
                            TstTypeCode = 1
                            Exit For
                        ElseIf (MeasRow("point") = "A") And (MeasRow("Result") = -999998) Then
                            TstTypeCode = 1
                            Exit For
                        ElseIf (MeasRow("Result") = -9300) Or (MeasRow("Result") = -9953) Then
                            TstTypeCode = 4
                            Exit For
                        ElseIf ((MeasRow("point") = "B") And ((MeasRow("Result") = -300) Or
                                (MeasRow("Result") = -3) Or (MeasRow("Result") = -30) Or
                                (MeasRow("Result") = -9999))) Or ((MeasRow("point") = "A") And
                                                                  (MeasRow("Result") = -999999)) Then
                            TstTypeCode = 3 '"INCONCLUSIVE"
                            Exit For
                        End If
                    Else
                        ' Rows for other points never exit the loop, so the last such row decides
                        ' the code. With a null Tester ID and Voltage below 3500, the code stays
                        ' as it was.
                        If IsDBNull(MeasRow("Tester ID")) Then
                            If MeasRow("Voltage") >= 3500 Then
                                ' A fixed cutoff date-time splits the outcome: tests after it get
                                ' 4 and earlier ones get 3.
                                If MeasRow("TestDateTime") > #11/30/2001 11:59:59 PM# Then
                                    TstTypeCode = 4 '"NO TTD"
                                Else
                                    TstTypeCode = 3 '"INCONCLUSIVE"
                                End If
                            End If
                        ElseIf MeasRow("Tester ID") Like "*HV" Then
                            ' Tester IDs matching *HV follow the same cutoff rule without any
                            ' voltage check.
                            If MeasRow("TestDateTime") > #11/30/2001 11:59:59 PM# Then
                                TstTypeCode = 4 '"NO TTD"
                            Else
                                TstTypeCode = 3 '"INCONCLUSIVE"
                            End If
                        Else
                            ' Any other non-null Tester ID marks the test as normal.
                            TstTypeCode = 1 'NORMAL
                        End If
                    End If
                Next

                'set the select statement for MEAS_EVENT Table
                'only select if rows exist that match your insert criteria then Fill the DS
                SqlStr = "select * from meas_event where 0 = 1"
                'these two variables are for the insert into MEAS_EVENT table
                ExCommand = New SqlClient.SqlDataAdapter(SqlStr, Me._sqlConnection)
                ' The "where 0 = 1" select returns no rows but loads the table schema. NewRow
                ' therefore gets the real columns, and the command builder can later derive an
                ' INSERT from this adapter.
                ExDataSet = New DataSet
                ExCommand.Fill(ExDataSet, "InsMeasEvent")

                'set the select statement for MEVENT_NUM_DATA Table
                'only select if rows exist that match your insert criteria then
                'Fill the DS
                SqlStr = "select * from mevent_num_data where 0 = 1"
                'these two variables are for the insert into MEVENT_NUM_DATA table
                InCommand = New SqlClient.SqlDataAdapter(SqlStr, Me._sqlConnection)
                InDataSet = New DataSet
                InCommand.Fill(InDataSet, "InsMeasEventData")

                ' cnt picks the MeasLocs row that pairs with the current result row. If there are
                ' more result rows than location rows, Rows(cnt) throws and the method returns
                ' False.
                cnt = 0

                'create a row in the measurement event table each
                'row should have a unique combination of the pk
                For Each MeasRow In MeasEventDataSet.Tables(0).Rows
                    ' Section 3 with point B and Result 9999.9 goes to InsertException rather than
                    ' to the normal rows; the locations site and id come from the paired row.
                    If (MEventRow("belmemex_as_sect_id") = 3) And (MeasRow(1) = 9999.9) And
                            (MeasRow(0) = "B") Then
                        Call InsertException(MeasRow, MeasLocDataSet.Tables(0).Rows(cnt),
                            ExDataSet, TstTypeCode, TecCode, AccessOleConnection, GMTEvent,
                            ConvDateTime, AssetOrgSite, AssetUUId,
                            2, CStr(MeasLocDataSet.Tables(0).Rows(cnt)("Meas_Loc_Site")),
                            CInt(MeasLocDataSet.Tables(0).Rows(cnt)("Meas_Loc_Id")), InDataSet, ifilenum,
                            CShort(MEventRow("belmemex_as_sect_id")))
                    ElseIf (MeasRow(1) < 0) Or ((MeasRow(0) = "D") And (MeasRow(1) = 9999999)) Or
                            (((MeasRow(0) = "II") Or (MeasRow(0) = "RI")) And
                            (MeasRow(1) = 100)) Then
                        'create sync test event data that is over range
                        'handles negatives for all tests and handles the
                        '999999. over range value for the walk away test
                        Call InsertOverrange(MeasRow, OverRangeDataSet,
                                MeasLocDataSet.Tables(0).Rows(cnt),
                                ExDataSet, InDataSet, TstTypeCode,
                                TecCode, AccessOleConnection,
                                GMTEvent, ConvDateTime,
                                AssetOrgSite, AssetUUId,
                                "Sync", MachineNumber, ifilenum)
                    Else
                        'create the mevent data row
                        'create a measevent row 'r'
                        Dim r As DataRow = ExDataSet.Tables(0).NewRow
                        ' Key and ml_* columns are copied from the positionally paired location
                        ' row, not from the result row.
                        r("Meas_Loc_Site") = MeasLocDataSet.Tables(0).Rows(cnt)("Meas_Loc_Site")
                        r("Meas_Loc_Id") = MeasLocDataSet.Tables(0).Rows(cnt)("Meas_Loc_Id")
                        r("gmt_event") = GMTEvent
                        r("ml_db_site") = MeasLocDataSet.Tables(0).Rows(cnt)("ml_db_site")
                        r("ml_db_id") = MeasLocDataSet.Tables(0).Rows(cnt)("ml_db_id")
                        r("ml_type_code") = MeasLocDataSet.Tables(0).Rows(cnt)("ml_type_code")
                        r("gmt_last_updated") = ConvDateTime
                        r("last_upd_db_site") = mGlobal_iSiteCode
                        r("last_upd_db_id") = mGlobal_iDbId
                        r("rstat_type_code") = 1
                        'add this row to the MEAS_EVENT dataset
                        ExDataSet.Tables(0).Rows.Add(r)

                        'create a mevent_num_data row 's'
                        Dim s As DataRow = InDataSet.Tables(0).NewRow
                        ' The num-data row uses the same location key and gmt_event as its
                        ' MEAS_EVENT row, which links the two inserts.
                        s("Meas_Loc_Site") = MeasLocDataSet.Tables(0).Rows(cnt)("Meas_Loc_Site")
                        s("Meas_Loc_Id") = MeasLocDataSet.Tables(0).Rows(cnt)("Meas_Loc_Id")
                        s("gmt_event") = GMTEvent
                        ' Engineering-unit columns come from the result row's conv_ref_point_info
                        ' join.
                        s("eu_db_site") = MeasRow("eu_db_site")
                        s("eu_db_id") = MeasRow("eu_db_id")
                        s("eu_type_code") = MeasRow("eu_type_code")
                        s("lc_status") = 0

                        'apply the temperature correction factor for sync test temperature
                        'this recovers the raw data value and proper temp corrected
                        'engineering unit must be 'G' value
                        If (MeasRow(0) = "G") And
                                (MeasRow("belmemex_mloc_id") = 30) Then
                            ' Only point G at mloc 30 is corrected. Example: Result 100 at Temp 25
                            ' gives 100 × (1 + 0.098) / 1.1704 ≈ 93.82.
                            s("data_value") = (MeasRow(1) * (1 + 0.00392 * Temp)) / 1.1704 'apply the temperature corr factor
                        Else
                            s("data_value") = MeasRow(1)
                        End If
                        s("gmt_last_updated") = ConvDateTime
                        s("last_upd_db_site") = mGlobal_iSiteCode
                        s("last_upd_db_id") = mGlobal_iDbId
                        s("rstat_type_code") = 1
                        s("lc_belmemex_class_type_id") = 1
                        ' Every num-data row of this test carries the single code chosen by the
                        ' classification loop.
                        s("lc_belmemex_tech_type_id") = TstTypeCode
                        'add the row
                        InDataSet.Tables(0).Rows.Add(s)
                    End If

                    ' cnt advances in every branch, so the pairing stays aligned when rows go to
                    ' InsertException or InsertOverrange.
                    cnt = cnt + 1
                Next

                'building the insert command object so we can update anything during this
                'session here we only want to insert
                ExCB = New SqlClient.SqlCommandBuilder(ExCommand)
                ' The builders derive commands from the schema-only selects; since the tables hold
                ' only added rows, only inserts will be issued.
                InCB = New SqlClient.SqlCommandBuilder(InCommand)

                ' Both data sets and their table names are passed in one call, so the MEAS_EVENT
                ' and MEVENT_NUM_DATA inserts are saved together.
                UpdateInOneTransaction(ExCB, ExDataSet, "InsMeasEvent", InCB, InDataSet, "InsMeasEventData")

                ' The adapters, data sets and builders are released here, after the save has
                ' finished with them.
                ExDataSet.Dispose()
                ExCommand.Dispose()
                InDataSet.Dispose()
                InCommand.Dispose()
                ExCB.Dispose()
                InCB.Dispose()

                'insert into belmemex_test_event.  true to look for cts overrange
                InsertBelmemexTestEvent(AccessOleConnection, mGlobal_iSiteCode, AssetUUId,
                        MachineNumber, ifilenum, CStr(MEventRow("TestDateTime")),
                        True, CShort(MEventRow("belmemex_as_sect_id")), 6, 0, 0)
            End If

            ' Yields to the UI again once the work for this event is done.
            Application.DoEvents()

            Return True
        Catch ex As Exception
            ' Sets the return value to False and falls through to End Function; Err still
            ' describes the caught exception used in the log line.
            InsertSyncTest = False
            PrintLine(ifilenum, Now & Chr(13) & Chr(10) &
                    "Error Occurred In Function InsertSyncTest: " &
                    Err.Description & Chr(13) & Chr(10) & "Number: " & Err.Number & Chr(13) & Chr(10) &
                    "Source: " & Err.Source & Chr(13) & Chr(10) & "Machine #: " & MachineNumber & Chr(13) & Chr(10))
        End Try

    End Function
End Class
