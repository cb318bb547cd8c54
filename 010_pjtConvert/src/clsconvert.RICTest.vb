' Converts one RIC test from the source Access data into new rows for meas_event, mevent_num_data
' and BelmeMex_sp_raw_data on the SQL connection, then records the test event. InsertRICTest first
' checks that point-type-1 measurement locations exist for test type 4. It then reads the Test
' Info values joined to their point mappings, picks a technique code, and scans the Diagnostic
' Data inductance samples for values above 250. Each mapped point becomes a meas_event row plus a
' numeric row that either copies the stored value, writes a flag, or recomputes the value from the
' samples; resistance sentinels go through InsertOverrange instead. The samples are then packed by
' Raw2Base64 into five raw-data rows, and the three row sets go to UpdateInOneTransaction before
' InsertBelmemexTestEvent runs, with any exception logged to the open file number and the result
' set to False.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Globalization

Partial Public Class clsconvert
    ''' <summary>
    ''' Returns True when it reaches the end, including the case where no point-type-1 location
    ''' exists and nothing is written. MachineNumber is the KeyVal bound into every source query.
    ''' MEventRow must carry TestDateTime, test_type_id and belmemex_as_sect_id, and ifilenum must
    ''' be an open file number for PrintLine.
    ''' </summary>
    Public Function InsertRICTest(ByRef AccessOleConnection As OleDbConnection, ByRef MeasLocSite As String, ByVal MeasLocId As Integer, ByRef AssetOrgSite As String, ByRef AssetUUId As String, ByRef MachineNumber As String, ByRef AssetType As Short, ByVal ifilenum As Short, ByRef MEventRow As DataRow) As Boolean
        Dim Res12, Res13, Res23, DeviationFactor, AvInductance, Eccentricity, LIR As Double
        Dim sMeasLocSite, sMeasDateTime As String
        Dim MeasLocDt, MeasEventDt, AssetDt As DataTable
        Dim MeasEventData As New DataSet
        Dim MeasLocs As New DataSet
        Dim DynData As New DataSet
        Dim MeasLocDr, DynDr, AssetDr As DataRow
        Dim MeasEventRow As DataRow
        Dim MeasEventDr, NumDataDr, SPRawDataDr As DataRow
        ' Starts empty and is handed to InsertOverrange whenever an overrange reading is found.
        Dim AMSTrendList As DataSet = New DataSet
        Dim strGmtNow, gmt_Event, OverrangeField As String
        Dim sSql, sSourceDB As String
        Dim iTestType, iMachineNum As Short
        Dim MeasDirection As Short
        Dim text_data_label As String
        Dim lMachineId, lMeasLocId As Integer
        Dim sUnits, tMeasLocSite As String
        Dim SplineOk, TmpResistanceOverrange As Boolean
        ' Starts at 0 and keeps its last value between recomputations, because only the inductance
        ' bands below assign it.
        Dim DeltaMin As Double
        Dim Data()
        Dim Trend(,) As Single = New Single(1, 1) {}
        ' Redimensioned for each diagnostic read to hold one row per sample and one column per
        ' phase, in the order Ind12, Ind13, Ind23, before it is passed to CalcStdDev.
        Dim IndRic(,) As Single = New Single(1, 1) {}
        Dim i, ii, iii, NumPtsInTrend As Short
        Dim iRowCount As Integer
        Dim TmpTechnique As Short
        Dim TmpMeasLocDataRow, TmpAssetDataRow As DataRow
        Dim mSQLStr As String
        Dim newMeasEventDS, MeasLocsDS, AssetDS, MeasEventDataDS, SPRawDataDS As DataSet
        Dim MeasEventDataAdp, AssetDataAdp, SPRawDataAdp As SqlDataAdapter
        Dim MeasLocsDataAdp As OleDbDataAdapter
        Dim dtMeasEventDataTable As DataTable
        Dim TmpIndPlus, TmpIndMinus As OleDbDataAdapter
        Dim drv As DataRowView
        Dim MaxCoef, CoefSD As Double
        Dim dirnum As Double
        Dim NewCoefSD As Double
        Dim MaxDrow As DataRow
        Dim NumInds, lastdegree As Short
        Dim RowCnt, RowAdded As Integer
        Dim AvCoefRow As DataRow
        Dim dsDeviationFactor As DataSet
        Dim DeviationFactorCnt As Double
        ' Set when any Diagnostic Data row has Ind12, Ind13 or Ind23 above 250. DeviationFactor
        ' and AvInductance points are then written as a flag with lc_status 1 and data_value 2
        ' instead of a number.
        Dim ric_indpm123 As Boolean = False

        ' DoEvents lets the progress form repaint the new label before the database reads begin.
        _progressFormInstance.lblProgress.Text = "Inserting RIC Test"
        Application.DoEvents()

        Try
            ' Both timestamps are computed once, so every row written for this test shares the
            ' same gmt_event and gmt_last_updated.
            strGmtNow = clsUtil.GetNowGMT()
            gmt_Event = clsUtil.ConvertToGMT(MEventRow("TestDateTime"), Nothing)
            gmt_Event = clsUtil.FormatDate(gmt_Event, 4)

            'get the MEas Locs
            'first get all the measurement locations table for ric tests

            sSql = "SELECT conv_ref_mlocs.AssetId, " &
                            "conv_ref_mlocs.belmemex_mloc_id, " &
                            "conv_ref_mlocs.meas_loc_id, " &
                            "conv_ref_mlocs.ml_db_site, " &
                            "conv_ref_mlocs.ml_db_id, " &
                            "conv_ref_mlocs.ml_type_code, " &
                            "conv_ref_mlocs.meas_loc_site, " &
                            "conv_ref_point_info.point_type " &
                       "FROM conv_ref_mlocs INNER JOIN conv_ref_point_info ON " &
                            "(conv_ref_mlocs.section_id = conv_ref_point_info.belmemex_as_sect_id) AND " &
                            "(conv_ref_mlocs.belmemex_mloc_id = conv_ref_point_info.belmemex_mloc_id) " &
                       "WHERE (((conv_ref_point_info.point_type)='1') AND " &
                              "((conv_ref_point_info.test_type_id)=4)) " &
                       "ORDER BY conv_ref_point_info.ordering_seq"

            ' The point-type-1 location list only decides whether any work is done at all; the
            ' variable is replaced with a new DataSet before its rows are needed.
            MeasLocsDataAdp = New OleDbDataAdapter(sSql, AccessOleConnection)
            MeasLocsDataAdp.Fill(MeasLocs, "MeasLocs")

            ' When no point-type-1 location is mapped for test type 4, everything is skipped and
            ' the function still returns True.
            If MeasLocs.Tables(0).Rows.Count > 0 Then
                ' get the Resistance data associated with the measloc, and date from the original data
                sSql = "SELECT [Test Info].Res12, " &
                    "[Test Info].Res13, " &
                    "[Test Info].Res23, " &
                    "[Test Info].[Tester ID]," &
                    "[Test Info].Voltage," &
                    "[Test Info].TestDateTime," &
                    "[Test Info].Increment," &
                              "[Test Info].AvInductance, " &
                              "[Test Info].DeviationFactor," &
                              "[Test Info].LIR," &
                              "[Test Info].Eccentricity," &
                              "ref_belmemex_meas_loc.ml_db_site, " &
                              "ref_belmemex_meas_loc.ml_db_id, " &
                              "ref_belmemex_meas_loc.ml_type_code, " &
                              "ref_belmemex_meas_loc.belmemex_ml_name, " &
                              "conv_ref_point_info.point_name, " &
                              "conv_ref_mlocs.AssetId, " &
                              "conv_ref_mlocs.meas_loc_site, " &
                              "conv_ref_mlocs.meas_loc_id, " &
                              "conv_ref_point_info.eu_db_site, " &
                              "conv_ref_point_info.eu_db_id, " &
                              "conv_ref_point_info.eu_type_code " &
                   "FROM conv_ref_mlocs INNER JOIN ((([" & mGlobal_sOrigDB & "].[Test Info] " &
                                         "INNER JOIN conv_ref_Sections ON ([Test Info].MtrSection = conv_ref_Sections.wv_section) AND ([Test Info].[Test Type] = conv_ref_Sections.wv_test_type)) " &
                                         "INNER JOIN conv_ref_point_info ON (conv_ref_Sections.belmemex_as_sect_id = conv_ref_point_info.belmemex_as_sect_id) AND (conv_ref_Sections.test_type_id = conv_ref_point_info.test_type_id)) " &
                                         "INNER JOIN ref_belmemex_meas_loc ON (conv_ref_point_info.belmemex_as_sect_id = ref_belmemex_meas_loc.belmemex_as_sect_id) AND (conv_ref_point_info.belmemex_mloc_id = ref_belmemex_meas_loc.belmemex_mloc_id)) ON " &
                                   "(conv_ref_mlocs.section_id = conv_ref_point_info.belmemex_as_sect_id) AND " &
                                   "(conv_ref_mlocs.belmemex_mloc_id = conv_ref_point_info.belmemex_mloc_id) " &
                   "WHERE ((([Test Info].KeyVal)=?) AND " &
                        "(([Test Info].TestDateTime)=#" & CDate(MEventRow("TestDateTime")).ToString("MM/dd/yyyy HH:mm:ss", CultureInfo.InvariantCulture) & "#) AND " &
                        "((conv_ref_point_info.point_type)='1'))"

                ' Returns one row per mapped point of type 1 for this machine and test time, and
                ' each row repeats the Test Info values beside that point's location and
                ' engineering-unit keys. The test time is embedded as an Access #MM/dd/yyyy
                ' HH:mm:ss# literal formatted with the invariant culture, so the local date order
                ' cannot swap day and month.
                MeasLocsDataAdp = New OleDbDataAdapter(sSql, AccessOleConnection)
                ' OleDb placeholders are positional, so this single value binds to the one ? on
                ' KeyVal. If() turns a Nothing machine number into an empty string, so the
                ' parameter always has a value.
                MeasLocsDataAdp.SelectCommand.Parameters.AddWithValue("?", If(MachineNumber, ""))
                MeasLocsDataAdp.Fill(MeasEventData, "MeasEventData")

                ' Rows(0) assumes the query matched; an empty result throws here and ends in the
                ' Catch. With no Tester ID the voltage decides the technique, otherwise the tester
                ' name does. Example: a Tester ID ending in HV on a test after the cutoff gives 4,
                ' the same tester at or before the cutoff gives 3, and any other non-null Tester
                ' ID gives 1.
                If IsDBNull(MeasEventData.Tables(0).Rows(0).Item("Tester ID")) Then
                    ' A voltage of exactly 3500 counts through the explicit equality test. Below
                    ' 3500 no technique is set here, and the later zero check turns the 0 into 1.
                    If MeasEventData.Tables(0).Rows(0).Item("Voltage") > 3500 Or MeasEventData.Tables(0).Rows(0).Item("Voltage") = 3500 Then
                        ' Only a test strictly after the cutoff moment gets technique 4; a test at
                        ' or before it gets 3.
                        If MeasEventData.Tables(0).Rows(0).Item("TestDateTime") > #11/30/2001 11:59:59 PM# Then
                            TmpTechnique = 4
                        Else
                            TmpTechnique = 3
                        End If
                    End If
                Else
                    ' Like "*HV" matches any Tester ID whose last two characters are HV.
                    If MeasEventData.Tables(0).Rows(0).Item("Tester ID") Like "*HV" Then
                        If MeasEventData.Tables(0).Rows(0).Item("TestDateTime") > #11/30/2001 11:59:59 PM# Then
                            TmpTechnique = 4
                        Else
                            TmpTechnique = 3
                        End If
                    Else
                        TmpTechnique = 1
                    End If
                End If

                'Add code to add a new row to the meas_event for these RIC tests
                'the measlocs with the method expression of constant will have the same reading for each phase
                'with minor increments 

                mSQLStr = "select * from meas_event where 0 = 1"
                ' The always-false 0 = 1 filter fills only the meas_event schema, with no rows.
                ' New rows can then be added locally, and the command builder later derives an
                ' insert command from this same adapter.
                Dim mevdm As New SqlDataAdapter(mSQLStr, _sqlConnection)
                Dim mevds As New DataSet()
                mevdm.Fill(mevds, "InsMeasEvent")

                ' TmpTechnique is still 0 only when Tester ID was null and Voltage was below 3500;
                ' technique 1 is used then.
                If TmpTechnique = 0 Then TmpTechnique = 1

                ' Uses the same empty-schema pattern for mevent_num_data. Each numeric row added
                ' to mends is paired with a meas_event row in mevds that has the same location and
                ' gmt_event.
                mSQLStr = "select * from mevent_num_data where 0 = 1"
                Dim mendm As New SqlDataAdapter(mSQLStr, _sqlConnection)
                Dim mends As New DataSet()
                mendm.Fill(mends, "InsMeasEventData")

                ' A fresh DataSet is needed because filling the existing one under the same table
                ' name would append the point-type-3 rows to the point-type-1 rows. Later code
                ' reads Tables(0) by position.
                MeasLocs = New DataSet

                ' Selects the point-type-3 locations of this test's section in ordering_seq order.
                ' Their first row is the target of overrange inserts in the point loop.
                sSql = "SELECT conv_ref_mlocs.AssetId, " &
                                    "conv_ref_mlocs.belmemex_mloc_id, " &
                                    "conv_ref_mlocs.meas_loc_id, " &
                                    "conv_ref_mlocs.ml_db_site, " &
                                    "conv_ref_mlocs.ml_db_id, " &
                                    "conv_ref_mlocs.ml_type_code, " &
                                    "conv_ref_mlocs.meas_loc_site, " &
                                    "conv_ref_point_info.point_type, " &
                                    "conv_ref_point_info.ordering_seq " &
                               "FROM conv_ref_mlocs INNER JOIN conv_ref_point_info ON " &
                                    "(conv_ref_mlocs.section_id = conv_ref_point_info.belmemex_as_sect_id) AND " &
                                    "(conv_ref_mlocs.belmemex_mloc_id = conv_ref_point_info.belmemex_mloc_id) " &
                                    "Where (((conv_ref_point_info.point_type) = '3') And ((conv_ref_point_info.test_type_id) = 4) And ((conv_ref_point_info.belmemex_as_sect_id) = " & MEventRow("belmemex_as_sect_id") & ")) " &
                               "ORDER BY conv_ref_point_info.ordering_seq"

                MeasLocsDataAdp = New OleDbDataAdapter(sSql, AccessOleConnection)
                MeasLocsDataAdp.Fill(MeasLocs, "MeasLocs")


                'Deal with overrange readings (-250, 99999, or >250)
                DynData = New DataSet
                ' This first Diagnostic Data read, ordered by Degree, feeds the above-250 scan and
                ' any recomputation of a null AvInductance.
                sSql = "SELECT [Diagnostic Data].Ind12, " & _
                        "[Diagnostic Data].Ind13, " & _
                        "[Diagnostic Data].Ind23, " & _
                        "[Diagnostic Data].[Balance Ind]," & _
                        "[Diagnostic Data].Degree " & _
                        "FROM [" & mGlobal_sOrigDB & "].[Test Info] INNER JOIN [" & mGlobal_sOrigDB & "].[Diagnostic Data] ON " & _
                                    "([Test Info].TestDateTime = [Diagnostic Data].TestDateTime) AND " & _
                                    "([Test Info].KeyVal = [Diagnostic Data].KeyVal) " & _
                        "WHERE ((([Test Info].[Test Type])=" & "" & MEventRow("test_type_id") & ") AND " & _
                               "(([Diagnostic Data].KeyVal)=?) AND " & _
                               "(([Diagnostic Data].TestDateTime)=#" & CDate(MEventRow("TestDateTime")).ToString("MM/dd/yyyy HH:mm:ss", CultureInfo.InvariantCulture) & "#))" & _
                                " order by degree"

                MeasLocsDataAdp = New OleDbDataAdapter(sSql, AccessOleConnection)
                MeasLocsDataAdp.SelectCommand.Parameters.AddWithValue("?", If(MachineNumber, ""))
                MeasLocsDataAdp.Fill(DynData, "DynData")

                ' A phase inductance above 250 in any sample sets the flag. Nothing in this call
                ' clears it again.
                For Each xdr As DataRow In DynData.Tables(0).Rows
                    If xdr(0) > 250 Or xdr(1) > 250 Or xdr(2) > 250 Then
                        ric_indpm123 = True
                    End If
                Next

                ' Each row is one mapped point, and point_name selects which column of the shared
                ' Test Info values that point converts.
                For Each datadr As DataRow In MeasEventData.Tables(0).Rows
                    ' Only the seven listed names set a label; any other name leaves it empty, so
                    ' that row produces nothing.
                    Select Case datadr.Item("point_name")
                        Case "Res12"
                            text_data_label = "Res12"
                        Case "Res13"
                            text_data_label = "Res13"
                        Case "Res23"
                            text_data_label = "Res23"
                        Case "DeviationFactor"
                            text_data_label = "DeviationFactor"
                        Case "AvInductance"
                            text_data_label = "AvInductance"
                        Case "Eccentricity"
                            text_data_label = "Eccentricity"
                        Case "LIR"
                            text_data_label = "LIR"
                    End Select
                    ' A label that is still Nothing also compares equal to "" in VB, so an unknown
                    ' name on the first row is skipped as well.
                    If text_data_label <> "" Then
                        ' Non-null values take the branches below; a null value is handled only
                        ' for AvInductance, in the Else part.
                        If Not IsDBNull(datadr(text_data_label)) Then
                            ' A value of 9999.9 in a resistance column is not stored as a number.
                            ' It goes to InsertOverrange together with the first Test Info row,
                            ' the first point-type-3 location, and mevds and mends, which are
                            ' saved afterwards.
                            If (datadr(text_data_label) = 9999.9 And (text_data_label = "Res12" Or text_data_label = "Res13" Or text_data_label = "Res23")) Then
                                MeasEventRow = MeasEventData.Tables(0).Rows(0)
                                MeasLocDr = MeasLocs.Tables(0).Rows(0)
                                iTestType = 1
                                iMachineNum = 1
                                OverrangeField = "Ric"
                                'the Ric readings can go from -250 < r < 250
                                InsertOverrange(MeasEventRow, AMSTrendList, MeasLocDr, mevds, mends, iTestType, iMachineNum, AccessOleConnection, gmt_Event, strGmtNow, AssetOrgSite, AssetUUId, OverrangeField, MachineNumber, ifilenum)
                            Else

                                ' When any inductance sample exceeded 250, DeviationFactor and
                                ' AvInductance are recorded as lc_status 1 with data_value 2
                                ' rather than their stored numbers.
                                If (text_data_label = "DeviationFactor" Or text_data_label = "AvInductance") And (ric_indpm123 = True) Then
                                    ' Every meas_event row carries this database's site code and
                                    ' id as last updater and rstat_type_code 1; the numeric rows
                                    ' below do the same.
                                    MeasEventDr = mevds.Tables(0).NewRow
                                    MeasEventDr("Meas_Loc_Site") = datadr("Meas_Loc_Site")
                                    MeasEventDr("Meas_Loc_Id") = datadr("Meas_Loc_Id")
                                    MeasEventDr("gmt_event") = gmt_Event
                                    MeasEventDr("ml_db_site") = datadr("ml_db_site")
                                    MeasEventDr("ml_db_id") = datadr("ml_db_id")
                                    MeasEventDr("ml_type_code") = datadr("ml_type_code")
                                    MeasEventDr("gmt_last_updated") = strGmtNow
                                    MeasEventDr("last_upd_db_site") = mGlobal_iSiteCode
                                    MeasEventDr("last_upd_db_id") = mGlobal_iDbId
                                    MeasEventDr("rstat_type_code") = 1
                                    mevds.Tables(0).Rows.Add(MeasEventDr)

                                    NumDataDr = mends.Tables(0).NewRow
                                    NumDataDr("Meas_Loc_Site") = datadr("Meas_Loc_Site")
                                    NumDataDr("Meas_Loc_Id") = datadr("Meas_Loc_Id")
                                    NumDataDr("gmt_event") = gmt_Event
                                    NumDataDr("eu_db_site") = datadr("eu_db_site")
                                    NumDataDr("eu_db_id") = datadr("eu_db_id")
                                    NumDataDr("eu_type_code") = datadr("eu_type_code")
                                    NumDataDr("lc_status") = 1
                                    NumDataDr("data_value") = 2
                                    NumDataDr("gmt_last_updated") = strGmtNow
                                    NumDataDr("last_upd_db_site") = mGlobal_iSiteCode
                                    NumDataDr("last_upd_db_id") = mGlobal_iDbId
                                    NumDataDr("rstat_type_code") = 1
                                    NumDataDr("lc_belmemex_class_type_id") = 1
                                    NumDataDr("lc_belmemex_tech_type_id") = TmpTechnique
                                    mends.Tables(0).Rows.Add(NumDataDr)
                                Else
                                    ' The stored value is copied when the point is neither
                                    ' DeviationFactor nor AvInductance, or when it is one of them
                                    ' and the stored DeviationFactor is nonzero. Example: Res13 of
                                    ' 1.2 is written as 1.2, while AvInductance with a
                                    ' DeviationFactor of 0 drops to the recomputation below.
                                    If ((text_data_label = "DeviationFactor" Or text_data_label = "AvInductance") And (datadr("DeviationFactor") <> 0)) Or (text_data_label <> "DeviationFactor" And text_data_label <> "AvInductance") Then
                                        MeasEventDr = mevds.Tables(0).NewRow
                                        MeasEventDr("Meas_Loc_Site") = datadr("Meas_Loc_Site")
                                        MeasEventDr("Meas_Loc_Id") = datadr("Meas_Loc_Id")
                                        MeasEventDr("gmt_event") = gmt_Event
                                        MeasEventDr("ml_db_site") = datadr("ml_db_site")
                                        MeasEventDr("ml_db_id") = datadr("ml_db_id")
                                        MeasEventDr("ml_type_code") = datadr("ml_type_code")
                                        MeasEventDr("gmt_last_updated") = strGmtNow
                                        MeasEventDr("last_upd_db_site") = mGlobal_iSiteCode
                                        MeasEventDr("last_upd_db_id") = mGlobal_iDbId
                                        MeasEventDr("rstat_type_code") = 1
                                        mevds.Tables(0).Rows.Add(MeasEventDr)

                                        NumDataDr = mends.Tables(0).NewRow
                                        NumDataDr("Meas_Loc_Site") = datadr("Meas_Loc_Site")
                                        NumDataDr("Meas_Loc_Id") = datadr("Meas_Loc_Id")
                                        NumDataDr("gmt_event") = gmt_Event
                                        NumDataDr("eu_db_site") = datadr("eu_db_site")
                                        NumDataDr("eu_db_id") = datadr("eu_db_id")
                                        NumDataDr("eu_type_code") = datadr("eu_type_code")
                                        ' LIR and Eccentricity are written with lc_status 3, and
                                        ' every other copied value with 0.
                                        If text_data_label = "LIR" Or text_data_label = "Eccentricity" Then
                                            NumDataDr("lc_status") = 3
                                        Else
                                            NumDataDr("lc_status") = 0
                                        End If
                                        NumDataDr("data_value") = datadr(text_data_label)
                                        NumDataDr("gmt_last_updated") = strGmtNow
                                        NumDataDr("last_upd_db_site") = mGlobal_iSiteCode
                                        NumDataDr("last_upd_db_id") = mGlobal_iDbId
                                        NumDataDr("rstat_type_code") = 1
                                        NumDataDr("lc_belmemex_class_type_id") = 1
                                        NumDataDr("lc_belmemex_tech_type_id") = TmpTechnique
                                        mends.Tables(0).Rows.Add(NumDataDr)
                                    Else
                                        ' Only the first Test Info row's DeviationFactor is tested
                                        ' here.
                                        If MeasEventData.Tables(0).Rows(0).Item("DeviationFactor") = 0 Then
                                            DynData = New DataSet
                                            ' This re-read has no ordering and replaces DynData,
                                            ' so later code that reads DynData in this call sees
                                            ' these rows instead of the Degree-ordered ones.
                                            sSql = "SELECT [Diagnostic Data].Ind12, " & _
                                                    "[Diagnostic Data].Ind13, " & _
                                                    "[Diagnostic Data].Ind23  " & _
                                                    "FROM [" & mGlobal_sOrigDB & "].[Test Info] INNER JOIN [" & mGlobal_sOrigDB & "].[Diagnostic Data] ON " & _
                                                                "([Test Info].TestDateTime = [Diagnostic Data].TestDateTime) AND " & _
                                                                "([Test Info].KeyVal = [Diagnostic Data].KeyVal) " & _
                                                    "WHERE ((([Test Info].[Test Type])=" & "" & MEventRow("test_type_id") & ") AND " & _
                                                           "(([Diagnostic Data].KeyVal)=?) AND " & _
                                                           "(([Diagnostic Data].TestDateTime)=#" & CDate(MEventRow("TestDateTime")).ToString("MM/dd/yyyy HH:mm:ss", CultureInfo.InvariantCulture) & "#))"

                                            MeasLocsDataAdp = New OleDbDataAdapter(sSql, AccessOleConnection)
                                            MeasLocsDataAdp.SelectCommand.Parameters.AddWithValue("?", If(MachineNumber, ""))
                                            MeasLocsDataAdp.Fill(DynData, "DynData")

                                            iRowCount = DynData.Tables(0).Rows.Count
                                            ' The ReDim gives iRowCount + 1 rows by 3 columns. The
                                            ' loop fills rows 0 to iRowCount - 1, and iRowCount
                                            ' goes to CalcStdDev as the count.
                                            ReDim IndRic(iRowCount, 2)

                                            'assign values to local array
                                            DynData.Dispose()

                                            ' With no samples, iii is -1 and the copy loop does
                                            ' not run.
                                            iii = iRowCount - 1
                                            For i = 0 To iii
                                                IndRic(i, 0) = DynData.Tables(0).Rows(i)("Ind12")
                                                IndRic(i, 1) = DynData.Tables(0).Rows(i)("Ind13")
                                                IndRic(i, 2) = DynData.Tables(0).Rows(i)("Ind23")
                                            Next i

                                            ' The AvInductance and LIR used below come from this
                                            ' call. Nothing else in this function assigns them.
                                            ' IndRic is (reading, phase), so all readings' three phases are taken.
                                            CalcStdDev(IndRic, AvInductance, LIR, iRowCount, 3)

                                            ' DeltaMin is a step size chosen by AvInductance band,
                                            ' with each upper bound exclusive. Below 10 gives
                                            ' 0.005, 100 up to 250 gives 0.1, and 3500 up to 5000
                                            ' gives 25. At 5000 or more no band matches, so
                                            ' DeltaMin keeps its previous value, which is 0 on the
                                            ' first pass.
                                            If AvInductance < 10 Then
                                                DeltaMin = 0.005
                                            ElseIf AvInductance < 50 Then
                                                DeltaMin = 0.01
                                            ElseIf AvInductance < 100 Then
                                                DeltaMin = 0.05
                                            ElseIf AvInductance < 250 Then
                                                DeltaMin = 0.1
                                            ElseIf AvInductance < 500 Then
                                                DeltaMin = 0.5
                                            ElseIf AvInductance < 1000 Then
                                                DeltaMin = 1
                                            ElseIf AvInductance < 1500 Then
                                                DeltaMin = 2.5
                                            ElseIf AvInductance < 2500 Then
                                                DeltaMin = 5
                                            ElseIf AvInductance < 3500 Then
                                                DeltaMin = 10
                                            ElseIf AvInductance < 5000 Then
                                                DeltaMin = 25
                                            End If

                                            ' DeviationFactor expresses LIR as a number of
                                            ' DeltaMin steps. Example: AvInductance 120 selects
                                            ' DeltaMin 0.1, so an LIR of 0.35 gives a
                                            ' DeviationFactor of 3.5.
                                            DeviationFactor = LIR / DeltaMin

                                            ' The recomputed values are written with lc_status 0.
                                            ' The point being converted decides whether
                                            ' DeviationFactor or AvInductance goes into
                                            ' data_value.
                                            MeasEventDr = mevds.Tables(0).NewRow
                                            MeasEventDr("Meas_Loc_Site") = datadr("Meas_Loc_Site")
                                            MeasEventDr("Meas_Loc_Id") = datadr("Meas_Loc_Id")
                                            MeasEventDr("gmt_event") = gmt_Event
                                            MeasEventDr("ml_db_site") = datadr("ml_db_site")
                                            MeasEventDr("ml_db_id") = datadr("ml_db_id")
                                            MeasEventDr("ml_type_code") = datadr("ml_type_code")
                                            MeasEventDr("gmt_last_updated") = strGmtNow
                                            MeasEventDr("last_upd_db_site") = mGlobal_iSiteCode
                                            MeasEventDr("last_upd_db_id") = mGlobal_iDbId
                                            MeasEventDr("rstat_type_code") = 1
                                            mevds.Tables(0).Rows.Add(MeasEventDr)

                                            NumDataDr = mends.Tables(0).NewRow
                                            NumDataDr("Meas_Loc_Site") = datadr("Meas_Loc_Site")
                                            NumDataDr("Meas_Loc_Id") = datadr("Meas_Loc_Id")
                                            NumDataDr("gmt_event") = gmt_Event
                                            NumDataDr("eu_db_site") = datadr("eu_db_site")
                                            NumDataDr("eu_db_id") = datadr("eu_db_id")
                                            NumDataDr("eu_type_code") = datadr("eu_type_code")
                                            NumDataDr("lc_status") = 0
                                            ' The DeviationFactor point and the AvInductance point
                                            ' each run this recomputation separately, and each
                                            ' stores only its own value.
                                            If text_data_label = "DeviationFactor" Then
                                                NumDataDr("data_value") = DeviationFactor
                                            ElseIf text_data_label = "AvInductance" Then
                                                NumDataDr("data_value") = AvInductance
                                            End If
                                            NumDataDr("gmt_last_updated") = strGmtNow
                                            NumDataDr("last_upd_db_site") = mGlobal_iSiteCode
                                            NumDataDr("last_upd_db_id") = mGlobal_iDbId
                                            NumDataDr("rstat_type_code") = 1
                                            NumDataDr("lc_belmemex_class_type_id") = 1
                                            NumDataDr("lc_belmemex_tech_type_id") = TmpTechnique
                                            mends.Tables(0).Rows.Add(NumDataDr)
                                        End If


                                    End If
                                End If

                            End If
                        Else
                            ' AvInductance is recomputed here from the inductance samples in
                            ' DynData, so the stored value does not depend on the order in which
                            ' point rows came back.
                            If text_data_label = "AvInductance" And IsDBNull(datadr(text_data_label)) Then

                                ' A null stored AvInductance still yields a row. It holds flag
                                ' value 2 with lc_status 1 when a sample exceeded 250, and
                                ' otherwise the AvInductance recomputed from the samples.
                                MeasEventDr = mevds.Tables(0).NewRow
                                MeasEventDr("Meas_Loc_Site") = datadr("Meas_Loc_Site")
                                MeasEventDr("Meas_Loc_Id") = datadr("Meas_Loc_Id")
                                MeasEventDr("gmt_event") = gmt_Event
                                MeasEventDr("ml_db_site") = datadr("ml_db_site")
                                MeasEventDr("ml_db_id") = datadr("ml_db_id")
                                MeasEventDr("ml_type_code") = datadr("ml_type_code")
                                MeasEventDr("gmt_last_updated") = strGmtNow
                                MeasEventDr("last_upd_db_site") = mGlobal_iSiteCode
                                MeasEventDr("last_upd_db_id") = mGlobal_iDbId
                                MeasEventDr("rstat_type_code") = 1
                                mevds.Tables(0).Rows.Add(MeasEventDr)

                                NumDataDr = mends.Tables(0).NewRow
                                NumDataDr("Meas_Loc_Site") = datadr("Meas_Loc_Site")
                                NumDataDr("Meas_Loc_Id") = datadr("Meas_Loc_Id")
                                NumDataDr("gmt_event") = gmt_Event
                                NumDataDr("eu_db_site") = datadr("eu_db_site")
                                NumDataDr("eu_db_id") = datadr("eu_db_id")
                                NumDataDr("eu_type_code") = datadr("eu_type_code")
                                'check if any measloc readings are overrange
                                If ric_indpm123 = True Then
                                    NumDataDr("lc_status") = 1
                                    NumDataDr("data_value") = 2
                                Else
                                    ' DynData holds whichever diagnostic read filled it last. That
                                    ' is the Degree-ordered read, or the unordered re-read if a
                                    ' recomputation ran for an earlier point.
                                    iRowCount = DynData.Tables(0).Rows.Count
                                    ReDim IndRic(iRowCount, 2)
                                    For i = 0 To iRowCount - 1
                                        IndRic(i, 0) = DynData.Tables(0).Rows(i)("Ind12")
                                        IndRic(i, 1) = DynData.Tables(0).Rows(i)("Ind13")
                                        IndRic(i, 2) = DynData.Tables(0).Rows(i)("Ind23")
                                    Next i
                                    ' The AvInductance variable passed to CalcStdDev here is the
                                    ' value written to data_value just below.
                                    CalcStdDev(IndRic, AvInductance, LIR, iRowCount, 3)
                                    NumDataDr("lc_status") = 0
                                    NumDataDr("data_value") = AvInductance
                                End If

                                NumDataDr("gmt_last_updated") = strGmtNow
                                NumDataDr("last_upd_db_site") = mGlobal_iSiteCode
                                NumDataDr("last_upd_db_id") = mGlobal_iDbId
                                NumDataDr("rstat_type_code") = 1
                                NumDataDr("lc_belmemex_class_type_id") = 1
                                NumDataDr("lc_belmemex_tech_type_id") = TmpTechnique
                                mends.Tables(0).Rows.Add(NumDataDr)

                            End If
                        End If

                    End If

                    ' Clearing the label stops a later row with an unlisted point_name from
                    ' reusing this row's label.
                    text_data_label = ""

                Next

                ' Re-fetches the point-type-3 locations into a new DataSet. The raw-data loop
                ' reads rows 0 to 4 from it, so fewer than five locations makes the indexing throw
                ' and the Catch report it.
                MeasLocs = New DataSet
                sSql = "SELECT conv_ref_mlocs.AssetId, " &
                                    "conv_ref_mlocs.belmemex_mloc_id, " &
                                    "conv_ref_mlocs.meas_loc_id, " &
                                    "conv_ref_mlocs.ml_db_site, " &
                                    "conv_ref_mlocs.ml_db_id, " &
                                    "conv_ref_mlocs.ml_type_code, " &
                                    "conv_ref_mlocs.meas_loc_site, " &
                                    "conv_ref_point_info.point_type, " &
                                    "conv_ref_point_info.ordering_seq " &
                               "FROM conv_ref_mlocs INNER JOIN conv_ref_point_info ON " &
                                    "(conv_ref_mlocs.section_id = conv_ref_point_info.belmemex_as_sect_id) AND " &
                                    "(conv_ref_mlocs.belmemex_mloc_id = conv_ref_point_info.belmemex_mloc_id) " &
                                    "Where (((conv_ref_point_info.point_type) = '3') And ((conv_ref_point_info.test_type_id) = 4) And ((conv_ref_point_info.belmemex_as_sect_id) = " & MEventRow("belmemex_as_sect_id") & ")) " &
                               "ORDER BY conv_ref_point_info.ordering_seq"

                MeasLocsDataAdp = New OleDbDataAdapter(sSql, AccessOleConnection)
                MeasLocsDataAdp.Fill(MeasLocs, "MeasLocs")

                DynData = New DataSet
                ' Re-reads Diagnostic Data ordered by Degree, so the last row carries the highest
                ' degree, which becomes max_units.
                sSql = "SELECT [Diagnostic Data].Ind12, " & _
                        "[Diagnostic Data].Ind13, " & _
                        "[Diagnostic Data].Ind23, " & _
                        "[Diagnostic Data].[Balance Ind]," & _
                        "[Diagnostic Data].Degree " & _
                        "FROM [" & mGlobal_sOrigDB & "].[Test Info] INNER JOIN [" & mGlobal_sOrigDB & "].[Diagnostic Data] ON " & _
                                    "([Test Info].TestDateTime = [Diagnostic Data].TestDateTime) AND " & _
                                    "([Test Info].KeyVal = [Diagnostic Data].KeyVal) " & _
                        "WHERE ((([Test Info].[Test Type])=" & "" & MEventRow("test_type_id") & ") AND " & _
                               "(([Diagnostic Data].KeyVal)=?) AND " & _
                               "(([Diagnostic Data].TestDateTime)=#" & CDate(MEventRow("TestDateTime")).ToString("MM/dd/yyyy HH:mm:ss", CultureInfo.InvariantCulture) & "#))" & _
                                " order by degree"


                MeasLocsDataAdp = New OleDbDataAdapter(sSql, AccessOleConnection)
                MeasLocsDataAdp.SelectCommand.Parameters.AddWithValue("?", If(MachineNumber, ""))
                MeasLocsDataAdp.Fill(DynData, "DynData")

                ' Only the first sample is tested for the -250 and 99999 sentinels. A match in any
                ' phase sends the test through InsertOverrange, and the raw-data rows below are
                ' still written. An empty sample set throws here.
                If DynData.Tables(0).Rows(0).Item("Ind12") = -250 Or DynData.Tables(0).Rows(0).Item("Ind12") = 99999 Or
                    DynData.Tables(0).Rows(0).Item("Ind13") = -250 Or DynData.Tables(0).Rows(0).Item("Ind13") = 99999 Or
                    DynData.Tables(0).Rows(0).Item("Ind23") = -250 Or DynData.Tables(0).Rows(0).Item("Ind23") = 99999 Then
                    MeasEventRow = MeasEventData.Tables(0).Rows(0)
                    MeasLocDr = MeasLocs.Tables(0).Rows(0)
                    iTestType = 1
                    iMachineNum = 1
                    OverrangeField = "Ric"
                    'the Ric readings can go from -250 < r < 250
                    InsertOverrange(MeasEventRow, AMSTrendList, MeasLocDr, mevds, mends, iTestType, iMachineNum, AccessOleConnection, gmt_Event, strGmtNow, AssetOrgSite, AssetUUId, OverrangeField, MachineNumber, ifilenum)

                ElseIf text_data_label <> "" Then

                End If

                ' Data(4) has five slots, indexes 0 to 4. Raw2Base64 receives them along with
                ' DynData, and one raw-data row is written per slot.
                ReDim Data(4)

                Raw2Base64(DynData, Data, False, True)
                ' RowAdded is the last sample index. Because of the Degree ordering, that row's
                ' Degree becomes max_units, while the row count becomes number_of_samples.
                RowAdded = DynData.Tables(0).Rows.Count - 1
                lastdegree = DynData.Tables(0).Rows(RowAdded).Item("Degree")
                NumPtsInTrend = DynData.Tables(0).Rows.Count

                ' Uses the empty-schema pattern again, so only new raw-data rows are inserted.
                mSQLStr = "select * from BelmeMex_sp_raw_data where 0 = 1"
                SPRawDataAdp = New SqlDataAdapter(mSQLStr, _sqlConnection)
                SPRawDataDS = New DataSet()
                SPRawDataAdp.Fill(SPRawDataDS, "InsSPRawData")

                ' Slot i pairs with point-type-3 location i. Each pair gets a meas_event row and a
                ' raw-data row with ordering_seq i + 1, so slots 0 to 4 become sequence 1 to 5.
                For i = 0 To UBound(Data)
                    MeasEventDr = mevds.Tables(0).NewRow
                    MeasEventDr("Meas_Loc_Site") = MeasLocs.Tables(0).Rows(i).Item("Meas_Loc_Site")
                    MeasEventDr("Meas_Loc_Id") = MeasLocs.Tables(0).Rows(i).Item("Meas_Loc_Id")
                    MeasEventDr("gmt_event") = gmt_Event
                    MeasEventDr("ml_db_site") = MeasLocs.Tables(0).Rows(i).Item("ml_db_site")
                    MeasEventDr("ml_db_id") = MeasLocs.Tables(0).Rows(i).Item("ml_db_id")
                    MeasEventDr("ml_type_code") = MeasLocs.Tables(0).Rows(i).Item("ml_type_code")
                    MeasEventDr("gmt_last_updated") = strGmtNow
                    MeasEventDr("last_upd_db_site") = mGlobal_iSiteCode
                    MeasEventDr("last_upd_db_id") = mGlobal_iDbId
                    MeasEventDr("rstat_type_code") = 1
                    mevds.Tables(0).Rows.Add(MeasEventDr)

                    SPRawDataDr = SPRawDataDS.Tables(0).NewRow
                    SPRawDataDr("Meas_Loc_Site") = MeasLocs.Tables(0).Rows(i).Item("Meas_Loc_Site")
                    SPRawDataDr("Meas_Loc_Id") = MeasLocs.Tables(0).Rows(i).Item("Meas_Loc_Id")
                    SPRawDataDr("gmt_event") = gmt_Event
                    SPRawDataDr("ordering_seq") = i + 1
                    ' The y and x engineering-unit keys are fixed literals here, not taken from
                    ' the point info. The x axis runs from off_units 0 up to lastdegree.
                    SPRawDataDr("eu_db_site") = "0000000000000000"
                    SPRawDataDr("eu_db_id") = 0
                    SPRawDataDr("eu_type_code") = 201
                    SPRawDataDr("off_units") = 0
                    SPRawDataDr("max_units") = lastdegree
                    SPRawDataDr("number_of_samples") = NumPtsInTrend
                    SPRawDataDr("x_eu_db_site") = "0000000000000000"
                    SPRawDataDr("x_eu_db_id") = 0
                    SPRawDataDr("x_eu_type_code") = 30
                    ' byteArray is not declared in this method; each slot's contents pass through
                    ' it into raw_data.
                    byteArray = Data(i)
                    SPRawDataDr("raw_data") = byteArray
                    SPRawDataDr("gmt_last_updated") = strGmtNow
                    SPRawDataDr("last_upd_db_site") = mGlobal_iSiteCode
                    SPRawDataDr("last_upd_db_id") = mGlobal_iDbId
                    SPRawDataDr("rstat_type_code") = 1
                    SPRawDataDS.Tables(0).Rows.Add(SPRawDataDr)

                Next

                'save all the analyzed data
                MeasLocs = New DataSet
                'set up command builders to build insert comand string
                Dim mevcb = New SqlCommandBuilder(mevdm)
                ' Each SqlCommandBuilder derives its insert command from the SELECT of the adapter
                ' it wraps, targeting meas_event, mevent_num_data and BelmeMex_sp_raw_data
                ' respectively. The builders go to UpdateInOneTransaction paired with their
                ' datasets and table names.
                Dim mencb = New SqlCommandBuilder(mendm)
                Dim spddcb = New SqlCommandBuilder(SPRawDataAdp)

                'insert the new records
                UpdateInOneTransaction(mevcb, mevds, "InsMeasEvent", mencb, mends, "InsMeasEventData", spddcb, SPRawDataDS, "InsSPRawData")

                ' Disposal comes only after the save returns, because the builders need their
                ' adapters in order to produce the insert commands.
                mevds.Dispose()
                mevdm.Dispose()

                mends.Dispose()
                mendm.Dispose()

                SPRawDataDS.Dispose()
                SPRawDataAdp.Dispose()

                ' After the builders are released, InsertBelmemexTestEvent records the event for
                ' this machine, test time and section with test type 4. It runs only when the
                ' point-type-1 check passed.
                mevcb.Dispose()
                mencb.Dispose()
                spddcb.Dispose()

                'Now insert a row into the BELMEMEX_test_event table
                Call InsertBelmemexTestEvent(AccessOleConnection, mGlobal_iSiteCode, AssetUUId, MachineNumber, ifilenum, MEventRow("TestDateTime"), True, MEventRow("belmemex_as_sect_id"), 4, 0, 0)

            End If

            ' Reached both after a full conversion and when the point-type-1 check skipped all
            ' work.
            Application.DoEvents()
            InsertRICTest = True

        Catch Excp As Exception
            InsertRICTest = False
            ' Appends the time, the Err details and the machine number to the open log file;
            ' inside a VB Catch block, Err reflects the caught exception.
            PrintLine(ifilenum, Now & vbCrLf &
                "Error Occurred In Function InsertRICTest: " & Err.Description & vbCrLf &
                "Number: " & Err.Number & vbCrLf &
                "Source: " & Err.Source & vbCrLf &
                "Machine #: " & MachineNumber & vbCrLf)
            ' The jump lands on the label just before End Function, so the function returns the
            ' False set above.
            GoTo InsertRICProcExit
        End Try

InsertRICProcExit:

    End Function
End Class
