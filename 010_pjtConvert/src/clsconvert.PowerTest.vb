' Converts one power test from the Access source into SQL Server rows. It first reads the test's
' waveform row and continues only when its raw data has the expected length and at least one
' measurement location exists. It then builds a SELECT from the section's point names and walks
' the measurement-location rows. Each row is paired by position with a result column, giving one
' meas_event row and one mevent_num_data row. Six waveform channels are then paired with
' point-type '3' locations to add meas_event and BelmeMex_sp_raw_data rows, and all three tables
' are written in one UpdateInOneTransaction call before InsertBelmemexTestEvent records the event.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Math


Partial Public Class clsconvert
    ''' <summary>
    ''' Converts one power test, identified by MEventRow's TestDateTime and belmemex_as_sect_id and
    ''' by MachineNumber. It writes meas_event, mevent_num_data and BelmeMex_sp_raw_data rows, then
    ''' records the test event. Returns False only when an exception occurs, after logging it to
    ''' file number ifilenum. Skipped tests return True.
    ''' </summary>
    Function InsertPowerTest(ByRef AccessOleConnection As System.Data.OleDb.OleDbConnection, ByRef MeasLocSite As String, ByVal MeasLocId As Integer, ByRef AssetOrgSite As String, ByRef AssetUUId As String, ByRef MachineNumber As String, ByRef AssetType As Short, ByVal ifilenum As Short, ByRef MEventRow As DataRow) As Boolean
        ' Written into the error log so each logged failure names this routine.
        Const sFunction As String = "InsertPowerTest"
        Dim sqlstm As String
        Dim myDataAdapter As Data.SqlClient.SqlDataAdapter
        Dim myds As DataSet
        Dim mydataadapter2 As Data.SqlClient.SqlDataAdapter
        Dim myds2 As DataSet
        Dim mydataadapter4 As Data.SqlClient.SqlDataAdapter
        Dim myds4 As DataSet
        Dim cmdbldr As Data.SqlClient.SqlCommandBuilder
        Dim cmdbldr2 As Data.SqlClient.SqlCommandBuilder
        Dim cmdbldr3 As Data.SqlClient.SqlCommandBuilder
        ' Both timestamps are computed once and shared by every row written for this test, so all
        ' rows of one test carry identical gmt_event and gmt_last_updated values.
        Dim dtNow As String = ""
        Dim dtTestDate As String = ""
        Dim iRow As Short
        Dim temps As String = ""

        ' Short defaults to 0. It first numbers the repeated SGL_OUTPUT_POWER point names while
        ' the SELECT is built, is reset afterwards, and then steps through the three derived
        ' columns in the row loop.
        Dim counter As Short
        Dim myStatus As Single

        Dim sGetDynamicColumns As String
        Dim sGetDynamicData As String
        ' These locals feed the EST_SPEED and EST_TORQUE derivations. They are copied out of the
        ' first scalar query so they survive TestDataScalar being replaced.
        Dim VoltPerHz As Double
        Dim RatedHP As Double
        Dim RatedSpeed As Double
        Dim CarrierFreq As Double
        Dim CalculatedFla As Double
        Dim SlipAtFLA As Double

        Dim DynDataSet As New DataSet
        Dim mDataAdapter As OleDb.OleDbDataAdapter
        Dim MeasEventDataSet As New DataSet
        Dim MeasLocsDataSet As New DataSet
        Dim TestDataScalar As New DataSet
        Dim PointNamesDataSet As New DataSet

        ' DoEvents lets the progress label repaint before the long database work blocks the UI
        ' thread.
        _progressFormInstance.lblProgress.Text = "Inserting Power Test"
        System.Windows.Forms.Application.DoEvents()

        Try

            ' Get the waveform data
            sGetDynamicData = "SELECT TBL_POWER_DATA.OLE_RAW_DATA, TBL_POWER_DATA.SGL_SAMP_FREQ, " _
                       & "TBL_POWER_DATA.INT_NUM_SAMP " _
                       & "FROM [" & mGlobal_sOrigDB & "].[Test Info] INNER JOIN [" & mGlobal_sOrigDB & "].TBL_POWER_DATA ON ([Test Info].TestDateTime = TBL_POWER_DATA.DAT_DATE_TIME) " _
                       & "AND ([Test Info].KeyVal = TBL_POWER_DATA.TXT_KEY_VAL) " _
                       & "WHERE ((([Test Info].KeyVal)=?) AND (([Test Info].TestDateTime)=#" & CDate(MEventRow("TestDateTime")).ToString("MM/dd/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "#))"
            ' The timestamp is formatted with the invariant culture inside # delimiters, so the
            ' Access date literal does not depend on the machine's locale. Tables are reached
            ' through the bracketed mGlobal_sOrigDB prefix.
            mDataAdapter = New OleDb.OleDbDataAdapter(sGetDynamicData, AccessOleConnection)
            ' OleDb binds ? placeholders by position, so the parameter name is not used. If()
            ' substitutes an empty string when MachineNumber is Nothing.
            mDataAdapter.SelectCommand.Parameters.AddWithValue("@KeyVal", If(MachineNumber, ""))
            mDataAdapter.Fill(DynDataSet, "DynData")

            ' Option Strict Off lets .length be resolved late on the Object column value. Any
            ' other length skips the whole conversion and still returns True. A missing waveform
            ' row makes Rows(0) throw, which lands in the Catch and returns False.
            If DynDataSet.Tables(0).Rows(0).Item("ole_raw_data").length = 24576 Then
                ' The event time is shifted to GMT and then re-formatted by FormatDate style 13.
                ' The result is kept as a string and assigned to every gmt_event column.
                dtNow = clsUtil.GetNowGMT
                dtTestDate = clsUtil.ConvertToGMT(CDate(MEventRow("TestDateTime")), Nothing)
                dtTestDate = clsUtil.FormatDate(CDate(dtTestDate), 13)

                ' Get measurement locations for the asset
                sqlstm = "SELECT conv_ref_mlocs.AssetId, conv_ref_mlocs.belmemex_mloc_id, conv_ref_mlocs.meas_loc_id, conv_ref_mlocs.ml_db_site, " _
                            & "conv_ref_mlocs.ml_db_id, conv_ref_mlocs.ml_type_code, conv_ref_mlocs.meas_loc_site " _
                            & "FROM conv_ref_mlocs INNER JOIN conv_ref_point_info ON (conv_ref_mlocs.section_id = conv_ref_point_info.belmemex_as_sect_id) " _
                            & "AND (conv_ref_mlocs.belmemex_mloc_id = conv_ref_point_info.belmemex_mloc_id) " _
                            & "WHERE (((conv_ref_point_info.point_type)='1') AND ((conv_ref_point_info.test_type_id)=13)) " _
                        & "ORDER BY conv_ref_point_info.ordering_seq"

                ' This result is used only as a gate at the Count check below. Its columns are not
                ' read.
                mDataAdapter = New OleDb.OleDbDataAdapter(sqlstm, AccessOleConnection)
                mDataAdapter.Fill(MeasLocsDataSet, "MeasLocs")

                ' The always-false WHERE 0 = 1 fills only the schema, giving empty tables with the
                ' target columns. The SqlCommandBuilders later derive INSERT commands from these
                ' tables.
                sqlstm = "select * from meas_event where 0 = 1"
                mydataadapter = New Data.SqlClient.SqlDataAdapter(sqlstm, _sqlConnection)
                myds = New DataSet()
                mydataadapter.Fill(myds, "InsMeasEvent")
                sqlstm = "select * from mevent_num_data where 0 = 1"
                mydataadapter2 = New Data.SqlClient.SqlDataAdapter(sqlstm, _sqlConnection)
                myds2 = New DataSet()
                mydataadapter2.Fill(myds2, "InsMeasEventData")

                sqlstm = "select * from BelmeMex_sp_raw_data where 0 = 1"
                mydataadapter4 = New Data.SqlClient.SqlDataAdapter(sqlstm, _sqlConnection)
                myds4 = New DataSet()
                mydataadapter4.Fill(myds4, "InsSPRawData")

                ' When no location rows exist, nothing is written and no test event is recorded.
                If MeasLocsDataSet.Tables(0).Rows.Count > 0 Then

                    ' Nov. 28, 2007 - The assetorgsite and assetuuid fields were 
                    ' removed from the conv_ref_point_info table.
                    sGetDynamicColumns = "SELECT conv_ref_point_info.point_name " _
                    & "From conv_ref_point_info " _
                    & "Where (((conv_ref_point_info.belmemex_as_sect_id) = ?) " _
                        & "And ((conv_ref_point_info.test_type_id) = 13) " _
                        & "And ((conv_ref_point_info.point_type) = '1')) " _
                        & "ORDER BY conv_ref_point_info.ordering_seq"


                    ' The section id parameter restricts point names to this test's section.
                    ' ordering_seq fixes the column order that later lines match by position.
                    mDataAdapter = New OleDb.OleDbDataAdapter(sGetDynamicColumns, AccessOleConnection)
                    mDataAdapter.SelectCommand.Parameters.AddWithValue("@SectId", MEventRow("belmemex_as_sect_id"))
                    mDataAdapter.Fill(PointNamesDataSet, "PointNames")

                    ' Each name is followed by ", ". The trailing comma is closed later by
                    ' appending Machine.FLA, so an empty point list still yields "Select
                    ' Machine.FLA FROM ...".
                    sqlstm = "Select "    ' Start the SQL statement
                    For Each mPointName As DataRow In PointNamesDataSet.Tables(0).Rows
                        ' The same column may appear several times and needs distinct result
                        ' names. For example, four SGL_OUTPUT_POWER entries become
                        ' SGL_OUTPUT_POWER, then aliases PER_FLA_HP, EST_SPEED and EST_TORQUE. A
                        ' fifth occurrence appends nothing but still advances counter.
                        If mPointName("point_name") = "SGL_OUTPUT_POWER" Then
                            If counter = 0 Then
                                sqlstm = sqlstm & mPointName("point_name") & ", "
                            ElseIf counter = 1 Then
                                sqlstm = sqlstm & mPointName("point_name") & " as PER_FLA_HP, "
                            ElseIf counter = 2 Then
                                sqlstm = sqlstm & mPointName("point_name") & " as EST_SPEED, "
                            ElseIf counter = 3 Then
                                sqlstm = sqlstm & mPointName("point_name") & " as EST_TORQUE, "
                            End If
                            counter = counter + 1
                        Else
                            sqlstm = sqlstm & mPointName("point_name") & ", "
                        End If
                    Next
                    ' The counter is reset so the row loop can reuse it to tell PER_FLA_HP,
                    ' EST_SPEED and EST_TORQUE apart.
                    counter = 0

                    sGetDynamicData = "SELECT Machine.OpSpeed, TBL_POWER_DATA.SGL_CARRIER_FREQ, " _
                        & "Machine.HP FROM [" & mGlobal_sOrigDB & "].TBL_POWER_DATA INNER JOIN [" & mGlobal_sOrigDB & "].Machine " _
                        & "ON TBL_POWER_DATA.TXT_KEY_VAL = Machine.KeyVal " _
                        & "WHERE (((Machine.KeyVal)=?) AND ((TBL_POWER_DATA.DAT_DATE_TIME)=#" & CDate(MEventRow("TestDateTime")).ToString("MM/dd/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "#))"
                    ' This first scalar query supplies only rated speed, horsepower and carrier
                    ' frequency for the derived speed and torque values.
                    TestDataScalar = New DataSet

                    ' Get test specific data
                    mDataAdapter = New OleDb.OleDbDataAdapter(sGetDynamicData, AccessOleConnection)
                    mDataAdapter.SelectCommand.Parameters.AddWithValue("@KeyVal", If(MachineNumber, ""))
                    mDataAdapter.Fill(TestDataScalar, "ScalarData")

                    ' CalculateNPPoles receives carrier frequency and OpSpeed. Its result divides
                    ' 120 times CarrierFreq in the EST_SPEED step, and a non-positive result skips
                    ' that step.
                    CalculatedFla = CalculateNPPoles(TestDataScalar.Tables(0).Rows(0).Item("SGL_CARRIER_FREQ"), TestDataScalar.Tables(0).Rows(0).Item("OpSpeed"))
                    ' Late-bound Object-to-Double conversions. A DBNull value here throws and ends
                    ' in the Catch.
                    RatedHP = TestDataScalar.Tables(0).Rows(0).Item("HP")
                    CarrierFreq = TestDataScalar.Tables(0).Rows(0).Item("SGL_CARRIER_FREQ")
                    RatedSpeed = TestDataScalar.Tables(0).Rows(0).Item("OpSpeed")

                    ' Machine.FLA is always the last column. SGL_PER_FLA reads it by name, so its
                    ' position after the point columns does not disturb the positional pairing.
                    sqlstm = sqlstm & "Machine.FLA FROM [" & mGlobal_sOrigDB & "].TBL_POWER_DATA " _
                        & "INNER JOIN [" & mGlobal_sOrigDB & "].Machine ON TBL_POWER_DATA.TXT_KEY_VAL = Machine.KeyVal WHERE TXT_KEY_VAL =? " _
                        & "AND DAT_DATE_TIME=#" & CDate(MEventRow("TestDateTime")).ToString("MM/dd/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "#"

                    ' Get test specific data
                    TestDataScalar = New DataSet
                    ' This replaces the earlier DataSet. From here on, column iRow of its single
                    ' row holds the value for location row iRow.
                    mDataAdapter = New OleDb.OleDbDataAdapter(sqlstm, AccessOleConnection)
                    mDataAdapter.SelectCommand.Parameters.AddWithValue("@KeyVal", If(MachineNumber, ""))
                    mDataAdapter.Fill(TestDataScalar, "ScalarData")

                    ' Rows come back in the same ordering_seq order as the point-name columns. The
                    ' loop relies on row n pairing with result column n.
                    sqlstm = "SELECT ref_belmemex_meas_loc.eu_db_site, ref_belmemex_meas_loc.eu_db_id, " _
            & "ref_belmemex_meas_loc.eu_type_code, ref_belmemex_meas_loc.ml_db_site, " _
            & "ref_belmemex_meas_loc.ml_db_id, ref_belmemex_meas_loc.ml_type_code, conv_ref_mlocs.meas_loc_id, " _
            & "conv_ref_mlocs.meas_loc_site, conv_ref_point_info.test_type_id, [Test Info].TestDateTime " _
            & "FROM ((ref_belmemex_meas_loc INNER JOIN conv_ref_mlocs ON (ref_belmemex_meas_loc.ml_type_code = conv_ref_mlocs.ml_type_code) " _
                & "AND (ref_belmemex_meas_loc.ml_db_id = conv_ref_mlocs.ml_db_id) " _
                & "AND (ref_belmemex_meas_loc.ml_db_site = conv_ref_mlocs.ml_db_site) " _
                & "AND (ref_belmemex_meas_loc.belmemex_as_sect_id = conv_ref_mlocs.section_id) " _
                & "AND (ref_belmemex_meas_loc.belmemex_mloc_id = conv_ref_mlocs.belmemex_mloc_id)) " _
                & "INNER JOIN conv_ref_point_info ON (ref_belmemex_meas_loc.belmemex_mloc_id = conv_ref_point_info.belmemex_mloc_id) " _
                & "AND (ref_belmemex_meas_loc.belmemex_as_sect_id = conv_ref_point_info.belmemex_as_sect_id)) " _
                & "INNER JOIN [" & mGlobal_sOrigDB & "].[Test Info] ON conv_ref_mlocs.KeyVal = [Test Info].KeyVal " _
            & "Where (((conv_ref_point_info.test_type_id) = 13) And ((conv_ref_point_info.point_type) = '1')) " _
            & "and [Test Info].TestDateTime=#" & CDate(MEventRow("TestDateTime")).ToString("MM/dd/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "# " _
            & "ORDER BY conv_ref_point_info.ordering_seq"

                    mDataAdapter = New OleDb.OleDbDataAdapter(sqlstm, AccessOleConnection)
                    mDataAdapter.Fill(MeasEventDataSet, "MeasEventData")

                    ' Scratch values carried between loop passes. k is set by SGL_I_AV and used by
                    ' SGL_CURRENT_ZERO. l is set by SGL_PER_FLA and used by EST_SPEED. u is set by
                    ' EST_SPEED and used by EST_TORQUE.
                    Dim i As Double
                    Dim j As Double
                    Dim k As Double
                    Dim l As Double
                    Dim u As Double

                    ' iRow is the shared index that ties each location row to its result column.
                    iRow = 0
                    For Each mEventDataRow As DataRow In MeasEventDataSet.Tables(0).Rows
                        ' Fill in MEvent table
                        Dim myMEventRow As DataRow = myds.Tables(0).NewRow
                        ' Every location row gets one meas_event row, whatever its column type, so
                        ' meas_event and mevent_num_data grow in step.
                        myMEventRow.Item("Meas_Loc_Site") = mEventDataRow("Meas_Loc_Site")
                        myMEventRow.Item("Meas_Loc_Id") = mEventDataRow("Meas_Loc_Id")
                        myMEventRow.Item("gmt_event") = dtTestDate
                        myMEventRow.Item("ml_db_site") = mEventDataRow("ml_db_site")
                        myMEventRow.Item("ml_db_id") = mEventDataRow("ml_db_id")
                        myMEventRow.Item("ml_type_code") = mEventDataRow("ml_type_code")
                        myMEventRow.Item("gmt_last_updated") = dtNow
                        myMEventRow.Item("last_upd_db_site") = mGlobal_iSiteCode
                        myMEventRow.Item("last_upd_db_id") = mGlobal_iDbId
                        myMEventRow.Item("rstat_type_code") = 1
                        myds.Tables(0).Rows.Add(myMEventRow)

                        ' The action is chosen by the name of the result column at the same
                        ' position as this location row. Aliased columns are matched by their
                        ' alias.
                        Select Case TestDataScalar.Tables(0).Columns(iRow).ColumnName
                            Case "SGL_PHASE_A_REAL", "SGL_PHASE_B_REAL", "SGL_PHASE_C_REAL", "SGL_TOT_REAL", _
                                 "SGL_PHASE_A_REACTIVE", "SGL_PHASE_B_REACTIVE", "SGL_PHASE_C_REACTIVE", "SGL_TOT_REACTIVE", _
                                 "SGL_PHASE_A_APP", "SGL_PHASE_B_APP", "SGL_PHASE_C_APP", "SGL_TOT_APP"
                                ' These values are stored divided by 1000. For example, 15000
                                ' becomes 15.
                                i = TestDataScalar.Tables(0).Rows(0).Item(iRow) / 1000
                                Dim InsNumDataRow As DataRow = myds2.Tables(0).NewRow
                                InsNumDataRow("Meas_Loc_Site") = mEventDataRow("Meas_Loc_Site")
                                InsNumDataRow("Meas_Loc_Id") = mEventDataRow("Meas_Loc_Id")
                                InsNumDataRow("gmt_event") = dtTestDate
                                InsNumDataRow("eu_db_site") = mEventDataRow("eu_db_site")
                                InsNumDataRow("eu_db_id") = mEventDataRow("eu_db_id")
                                InsNumDataRow("eu_type_code") = mEventDataRow("eu_type_code")
                                InsNumDataRow("lc_status") = 0
                                InsNumDataRow("data_value") = i
                                InsNumDataRow("gmt_last_updated") = dtNow
                                InsNumDataRow("last_upd_db_site") = mGlobal_iSiteCode
                                InsNumDataRow("last_upd_db_id") = mGlobal_iDbId
                                InsNumDataRow("rstat_type_code") = 1
                                InsNumDataRow("lc_belmemex_class_type_id") = 2
                                InsNumDataRow("lc_belmemex_tech_type_id") = 2
                                myds2.Tables(0).Rows.Add(InsNumDataRow)

                            Case "SGL_NEMA_PH_PH", "SGL_NEMA_HVF", "SGL_CURRENT_ZERO", "SGL_I_AV"
                                ' SGL_CURRENT_ZERO is stored multiplied by k. k comes from an
                                ' earlier SGL_I_AV column, so that column must precede it in
                                ' ordering_seq. Otherwise k is still 0 and the stored value is 0;
                                ' for example, 0.1 with k = 30 stores 3.
                                If TestDataScalar.Tables(0).Columns(iRow).ColumnName = "SGL_CURRENT_ZERO" Then
                                    j = TestDataScalar.Tables(0).Rows(0).Item(iRow) * k
                                ElseIf TestDataScalar.Tables(0).Columns(iRow).ColumnName = "SGL_I_AV" Then
                                    k = TestDataScalar.Tables(0).Rows(0).Item(iRow)
                                Else
                                    ' SGL_NEMA_PH_PH and SGL_NEMA_HVF are stored multiplied by
                                    ' 100. For example, 0.02 becomes 2.
                                    i = TestDataScalar.Tables(0).Rows(0).Item(iRow) * 100
                                End If
                                Dim InsNumDataRow As DataRow = myds2.Tables(0).NewRow
                                InsNumDataRow("Meas_Loc_Site") = mEventDataRow("Meas_Loc_Site")
                                InsNumDataRow("Meas_Loc_Id") = mEventDataRow("Meas_Loc_Id")
                                InsNumDataRow("gmt_event") = dtTestDate
                                InsNumDataRow("eu_db_site") = mEventDataRow("eu_db_site")
                                InsNumDataRow("eu_db_id") = mEventDataRow("eu_db_id")
                                InsNumDataRow("eu_type_code") = mEventDataRow("eu_type_code")
                                InsNumDataRow("lc_status") = 0
                                If TestDataScalar.Tables(0).Columns(iRow).ColumnName = "SGL_CURRENT_ZERO" Then
                                    InsNumDataRow("data_value") = j
                                ElseIf TestDataScalar.Tables(0).Columns(iRow).ColumnName = "SGL_I_AV" Then
                                    InsNumDataRow("data_value") = k
                                Else
                                    InsNumDataRow("data_value") = i
                                End If
                                InsNumDataRow("gmt_last_updated") = dtNow
                                InsNumDataRow("last_upd_db_site") = mGlobal_iSiteCode
                                InsNumDataRow("last_upd_db_id") = mGlobal_iDbId
                                InsNumDataRow("rstat_type_code") = 1
                                InsNumDataRow("lc_belmemex_class_type_id") = 2
                                InsNumDataRow("lc_belmemex_tech_type_id") = 2
                                myds2.Tables(0).Rows.Add(InsNumDataRow)

                            Case "SGL_PER_FLA"
                                Dim InsNumDataRow As DataRow = myds2.Tables(0).NewRow
                                InsNumDataRow("Meas_Loc_Site") = mEventDataRow("Meas_Loc_Site")
                                InsNumDataRow("Meas_Loc_Id") = mEventDataRow("Meas_Loc_Id")
                                InsNumDataRow("gmt_event") = dtTestDate
                                InsNumDataRow("eu_db_site") = mEventDataRow("eu_db_site")
                                InsNumDataRow("eu_db_id") = mEventDataRow("eu_db_id")
                                InsNumDataRow("eu_type_code") = mEventDataRow("eu_type_code")
                                InsNumDataRow("lc_status") = 0
                                ' Average current as a percentage of Machine.FLA. For example, 30
                                ' / 40 * 100 = 75. The value is kept in l for the EST_SPEED step,
                                ' so SGL_PER_FLA must come earlier in the column order.
                                l = (TestDataScalar.Tables(0).Rows(0)("SGL_I_AV") / TestDataScalar.Tables(0).Rows(0)("FLA")) * 100
                                InsNumDataRow("data_value") = l
                                InsNumDataRow("gmt_last_updated") = dtNow
                                InsNumDataRow("last_upd_db_site") = mGlobal_iSiteCode
                                InsNumDataRow("last_upd_db_id") = mGlobal_iDbId
                                InsNumDataRow("rstat_type_code") = 1
                                InsNumDataRow("lc_belmemex_class_type_id") = 2
                                InsNumDataRow("lc_belmemex_tech_type_id") = 2
                                myds2.Tables(0).Rows.Add(InsNumDataRow)

                            Case "PER_FLA_HP", "EST_SPEED", "EST_TORQUE"
                                Dim InsNumDataRow As DataRow = myds2.Tables(0).NewRow
                                InsNumDataRow("Meas_Loc_Site") = mEventDataRow("Meas_Loc_Site")
                                InsNumDataRow("Meas_Loc_Id") = mEventDataRow("Meas_Loc_Id")
                                InsNumDataRow("gmt_event") = dtTestDate
                                InsNumDataRow("eu_db_site") = mEventDataRow("eu_db_site")
                                InsNumDataRow("eu_db_id") = mEventDataRow("eu_db_id")
                                InsNumDataRow("eu_type_code") = mEventDataRow("eu_type_code")
                                InsNumDataRow("lc_status") = 0
                                ' The branch is picked by counter rather than by column name, so
                                ' the three aliases must arrive in the order they were generated.
                                ' PER_FLA_HP is output power over rated HP times 100; for example,
                                ' 10 / 20 * 100 = 50.
                                If counter = 0 Then
                                    InsNumDataRow("data_value") = (TestDataScalar.Tables(0).Rows(0)("SGL_OUTPUT_POWER") / RatedHP) * 100
                                    counter = counter + 1
                                ElseIf counter = 1 Then
                                    ' EST_SPEED calculation
                                    If CalculatedFla > 0 Then

                                        ' With CarrierFreq 60 and CalculatedFla 4, VoltPerHz = 120
                                        ' * 60 / 4 = 1800. When CalculatedFla is not positive,
                                        ' data_value is left unset and u keeps its earlier value.
                                        VoltPerHz = 120 * CarrierFreq / CalculatedFla
                                        ' Slip is scaled linearly from 25 to 100 percent of FLA
                                        ' using l. With l = 75 and RatedSpeed 1750, SlipAtFLA =
                                        ' (75 - 25) * (1800 - 1750) / 75 = 33.33, giving an
                                        ' estimated speed of 1766.67.
                                        SlipAtFLA = (l - 25) * (VoltPerHz - RatedSpeed) / (100 - 25)
                                        ' Below 25 percent FLA the slip is negative, so the
                                        ' unreduced VoltPerHz is stored instead.
                                        If SlipAtFLA < 0 Then
                                            InsNumDataRow("data_value") = VoltPerHz
                                            u = VoltPerHz
                                        Else
                                            InsNumDataRow("data_value") = VoltPerHz - SlipAtFLA
                                            u = VoltPerHz - SlipAtFLA    ' Used later in EST_TORQUE calculation
                                        End If
                                    End If
                                    counter = counter + 1
                                ElseIf counter = 2 Then
                                    ' Torque is output power times 5252 divided by the estimated
                                    ' speed u. For example, 10 * 5252 / 1766.67 = 29.73. A zero
                                    ' power or speed stores 0 and avoids the division.
                                    If TestDataScalar.Tables(0).Rows(0)("SGL_OUTPUT_POWER") > 0 And u > 0 Then
                                        InsNumDataRow("data_value") = (TestDataScalar.Tables(0).Rows(0)("SGL_OUTPUT_POWER") * 5252) / u
                                    Else
                                        InsNumDataRow("data_value") = 0
                                    End If
                                Else
                                    ' Ignore for now
                                End If
                                InsNumDataRow("gmt_last_updated") = dtNow
                                InsNumDataRow("last_upd_db_site") = mGlobal_iSiteCode
                                InsNumDataRow("last_upd_db_id") = mGlobal_iDbId
                                InsNumDataRow("rstat_type_code") = 1
                                InsNumDataRow("lc_belmemex_class_type_id") = 2
                                InsNumDataRow("lc_belmemex_tech_type_id") = 2
                                myds2.Tables(0).Rows.Add(InsNumDataRow)
                            Case Else
                                Dim InsNumDataRow As DataRow = myds2.Tables(0).NewRow
                                InsNumDataRow("Meas_Loc_Site") = mEventDataRow("Meas_Loc_Site")
                                InsNumDataRow("Meas_Loc_Id") = mEventDataRow("Meas_Loc_Id")
                                InsNumDataRow("gmt_event") = dtTestDate
                                InsNumDataRow("eu_db_site") = mEventDataRow("eu_db_site")
                                InsNumDataRow("eu_db_id") = mEventDataRow("eu_db_id")
                                InsNumDataRow("eu_type_code") = mEventDataRow("eu_type_code")
                                InsNumDataRow("lc_status") = 0
                                ' Any other column, including Machine.FLA if a location row
                                ' reaches it, is copied unchanged.
                                InsNumDataRow("data_value") = TestDataScalar.Tables(0).Rows(0)(iRow)
                                InsNumDataRow("gmt_last_updated") = dtNow
                                InsNumDataRow("last_upd_db_site") = mGlobal_iSiteCode
                                InsNumDataRow("last_upd_db_id") = mGlobal_iDbId
                                InsNumDataRow("rstat_type_code") = 1
                                InsNumDataRow("lc_belmemex_class_type_id") = 2
                                InsNumDataRow("lc_belmemex_tech_type_id") = 2
                                myds2.Tables(0).Rows.Add(InsNumDataRow)
                        End Select
                        ' iRow is Short, so the positional pairing assumes fewer than 32768
                        ' location rows.
                        iRow = iRow + 1
                    Next


                    ' Drain datasets
                    TestDataScalar = New DataSet
                    ' The point-type '1' results are no longer needed. MeasLocsDataSet is refilled
                    ' below with the waveform locations.
                    MeasLocsDataSet = New DataSet

                    ' Get the measurement locations info
                    ' Nov. 28, 2007 - Use the section id rather than assetorgsite and assetuuid
                    sqlstm = "SELECT conv_ref_mlocs.AssetId, conv_ref_mlocs.belmemex_mloc_id, conv_ref_mlocs.meas_loc_id, " _
            & "conv_ref_mlocs.ml_db_site, conv_ref_mlocs.ml_db_id, conv_ref_mlocs.ml_type_code, conv_ref_mlocs.meas_loc_site, " _
            & "ref_BelmeMex_test_mloc.test_type_id, ref_BelmeMex_meas_loc.belmemex_ml_name, ref_BelmeMex_test_mloc.ordering_seq " _
            & ",ref_BelmeMex_meas_loc.eu_db_site, ref_BelmeMex_meas_loc.eu_db_id, ref_BelmeMex_meas_loc.eu_type_code " _
            & "FROM (conv_ref_point_info INNER JOIN conv_ref_mlocs " _
            & "ON (conv_ref_point_info.belmemex_mloc_id = conv_ref_mlocs.belmemex_mloc_id) " _
            & "AND (conv_ref_point_info.belmemex_as_sect_id = conv_ref_mlocs.section_id)) " _
            & "INNER JOIN (ref_BelmeMex_test_mloc INNER JOIN ref_BelmeMex_meas_loc " _
            & "ON (ref_BelmeMex_test_mloc.belmemex_as_sect_id = ref_BelmeMex_meas_loc.belmemex_as_sect_id) " _
            & "AND (ref_BelmeMex_test_mloc.belmemex_mloc_id = ref_BelmeMex_meas_loc.belmemex_mloc_id)) " _
            & "ON (conv_ref_point_info.belmemex_as_sect_id = ref_BelmeMex_test_mloc.belmemex_as_sect_id) " _
            & "AND (conv_ref_point_info.belmemex_mloc_id = ref_BelmeMex_test_mloc.belmemex_mloc_id)" _
            & "WHERE (((conv_ref_mlocs.section_id)=?)" _
            & " AND ((conv_ref_point_info.test_type_id)=13) AND " _
            & "((conv_ref_point_info.point_type)='3')) AND ((ref_BelmeMex_test_mloc.test_type_id)=13) " _
            & "ORDER BY ref_BelmeMex_test_mloc.ordering_seq"

                    ' This selects point type '3' locations for the section, ordered by
                    ' ref_BelmeMex_test_mloc.ordering_seq. Row n receives waveform channel n.
                    mDataAdapter = New OleDb.OleDbDataAdapter(sqlstm, AccessOleConnection)
                    ' The section id again identifies the test's section, matching the point-name
                    ' query above.
                    mDataAdapter.SelectCommand.Parameters.AddWithValue("@SectId", MEventRow("belmemex_as_sect_id"))
                    mDataAdapter.Fill(MeasLocsDataSet, "MeasLocs")

                    ' Pick test event station data
                    Dim nData(5) As Object
                    ' The start time is kept as a string so myStatus can hold the elapsed seconds
                    ' of the Raw2Base64 call.
                    temps = CStr(Now)
                    ' Raw2Base64 is handed the waveform DataSet and the six-slot nData array. The
                    ' loop below stores nData(iRow) as each channel's raw_data.
                    basRaw2Base64.Raw2Base64(DynDataSet, nData, True, True)
                    myStatus = DateDiff(DateInterval.Second, CDate(temps), Now())

                    ' nData(5) has six slots, so the loop runs six times. MeasLocsDataSet needs at
                    ' least six rows; fewer makes Rows(iRow) throw and the function returns False
                    ' with nothing written.
                    For iRow = 0 To UBound(nData)
                        ' Fill in MEvent table
                        Dim myMEventRow As DataRow = myds.Tables(0).NewRow
                        myMEventRow.Item("Meas_Loc_Site") = MeasLocsDataSet.Tables(0).Rows(iRow).Item("Meas_Loc_Site")
                        myMEventRow.Item("Meas_Loc_Id") = MeasLocsDataSet.Tables(0).Rows(iRow).Item("Meas_Loc_Id")
                        myMEventRow.Item("gmt_event") = dtTestDate
                        myMEventRow.Item("ml_db_site") = MeasLocsDataSet.Tables(0).Rows(iRow).Item("ml_db_site")
                        myMEventRow.Item("ml_db_id") = MeasLocsDataSet.Tables(0).Rows(iRow).Item("ml_db_id")
                        myMEventRow.Item("ml_type_code") = MeasLocsDataSet.Tables(0).Rows(iRow).Item("ml_type_code")
                        myMEventRow.Item("gmt_last_updated") = dtNow
                        myMEventRow.Item("last_upd_db_site") = mGlobal_iSiteCode
                        myMEventRow.Item("last_upd_db_id") = mGlobal_iDbId
                        myMEventRow.Item("rstat_type_code") = 1
                        myds.Tables(0).Rows.Add(myMEventRow)

                        ' Fill in BelmeMex_sp_raw_data
                        Dim InsSpRawDataRow As DataRow = myds4.Tables(0).NewRow
                        InsSpRawDataRow("Meas_Loc_Site") = MeasLocsDataSet.Tables(0).Rows(iRow).Item("Meas_Loc_Site")
                        InsSpRawDataRow("Meas_Loc_Id") = MeasLocsDataSet.Tables(0).Rows(iRow).Item("Meas_Loc_Id")
                        InsSpRawDataRow("gmt_event") = dtTestDate
                        ' The sequence is 1-based, so channels are numbered 1 through 6.
                        InsSpRawDataRow("ordering_seq") = iRow + 1
                        InsSpRawDataRow("eu_db_site") = MeasLocsDataSet.Tables(0).Rows(iRow).Item("eu_db_site")
                        InsSpRawDataRow("eu_db_id") = MeasLocsDataSet.Tables(0).Rows(iRow).Item("eu_db_id")
                        InsSpRawDataRow("eu_type_code") = MeasLocsDataSet.Tables(0).Rows(iRow).Item("eu_type_code")
                        InsSpRawDataRow("off_units") = 0
                        ' The record duration is sample count over sample frequency. For example,
                        ' 4096 samples at 2048 gives 2.
                        InsSpRawDataRow("max_units") = CDbl(DynDataSet.Tables(0).Rows(0).Item("INT_NUM_SAMP") / DynDataSet.Tables(0).Rows(0).Item("SGL_SAMP_FREQ"))
                        InsSpRawDataRow("number_of_samples") = DynDataSet.Tables(0).Rows(0).Item("INT_NUM_SAMP")
                        ' The x-axis unit columns get the same fixed values for every channel.
                        InsSpRawDataRow("x_eu_db_site") = "0000000000000000"
                        InsSpRawDataRow("x_eu_db_id") = 0
                        InsSpRawDataRow("x_eu_type_code") = 30
                        ' The channel bytes pass through the class-level byteArray before being
                        ' stored.
                        byteArray = nData(iRow)
                        InsSpRawDataRow("raw_data") = byteArray
                        InsSpRawDataRow("gmt_last_updated") = dtNow
                        InsSpRawDataRow("last_upd_db_site") = mGlobal_iSiteCode
                        InsSpRawDataRow("last_upd_db_id") = mGlobal_iDbId
                        InsSpRawDataRow("rstat_type_code") = 1
                        myds4.Tables(0).Rows.Add(InsSpRawDataRow)
                    Next iRow

                    ' Perform group insert

                    ' Update datasets
                    cmdbldr = New SqlClient.SqlCommandBuilder(mydataadapter)
                    ' Each builder derives its INSERT command from its adapter's schema-only
                    ' SELECT.
                    cmdbldr2 = New SqlClient.SqlCommandBuilder(mydataadapter2)
                    cmdbldr3 = New SqlClient.SqlCommandBuilder(mydataadapter4)
                    ' All three tables are handed over in one call. An exception here skips the
                    ' test event below and returns False.
                    UpdateInOneTransaction(cmdbldr, myds, "InsMeasEvent", cmdbldr2, myds2, "InsMeasEventData", cmdbldr3, myds4, "InsSPRawData")

                    ' The adapters, DataSets and builders are disposed only on this path. Early
                    ' exits and exceptions leave them to the garbage collector.
                    myds.Dispose()
                    mydataadapter.Dispose()
                    myds2.Dispose()
                    mydataadapter2.Dispose()
                    myds4.Dispose()
                    mydataadapter4.Dispose()
                    cmdbldr.Dispose()
                    cmdbldr2.Dispose()
                    cmdbldr3.Dispose()

                    ' The test event is recorded only after the rows were written, using test type
                    ' 13 and the section id from MEventRow.
                    InsertBelmemexTestEvent(AccessOleConnection, mGlobal_iSiteCode, AssetUUId, MachineNumber, ifilenum, MEventRow("TestDateTime"), True, MEventRow("belmemex_as_sect_id"), 13, 0, 0)

                Else
                    ' Number of items returned in measlocs dataset is 0
                End If

            End If


            System.Windows.Forms.Application.DoEvents()
            ' This is also reached when the raw length check fails or no location rows exist, so
            ' those tests are reported as converted.
            InsertPowerTest = True
        Catch e As Exception
            ' In VB, the Catch also fills the Err object, so Err.Description, Err.Number and
            ' Err.Source describe the exception written to file number ifilenum.
            InsertPowerTest = False
            PrintLine(ifilenum, Now & Chr(13) & Chr(10) _
                & "Error Occurred In Function " & sFunction & ": " & Err.Description & Chr(13) & Chr(10) _
                & "Number: " & Err.Number & Chr(13) & Chr(10) _
                    & "Source: " & Err.Source & Chr(13) & Chr(10) _
                & "Machine #: " & MachineNumber & Chr(13) & Chr(10))
            Exit Function
        End Try
    End Function
End Class
