' Converts one AC standard test from an Access source into measurement rows for a SQL Server
' database. InsertACStandardTest reads the section's measurement locations from the conv_ref
' tables, then reads the test's point results from the original database. Both reads are sorted by
' ordering_seq, so row i of one lines up with row i of the other. A first pass over the results
' picks one class value for the whole test. A second pass sends each point to InsertOverrange,
' InsertException or a new pair of meas_event and mevent_num_data rows, and sums J, K and L
' readings into an averaged extra point. Both tables are then written together, and the test event
' is recorded through InsertBelmemexTestEvent.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.FileIO
Imports Util.clsUtil
Imports System.Data.OleDb
Partial Public Class clsconvert
    ''' <summary>
    ''' Returns True after a full conversion, and also when the section has no matching measurement
    ''' locations, in which case nothing is written. Any exception is caught below, logged to file
    ''' number ifilenum and turned into False, and that includes one from the database writes.
    ''' Callers see a failure only through the return value. MEventRow must supply TestDateTime and
    ''' belmemex_as_sect_id, and MeasLocSite is stored on every new row.
    ''' </summary>
    Function InsertACStandardTest(ByRef AccessOleConnection As OleDbConnection, ByRef MeasLocSite As String, ByVal MeasLocId As Integer, ByRef AssetOrgSite As String, ByRef AssetUUId As String, ByRef MachineNumber As String, ByRef AssetType As Short, ByVal ifilenum As Short, ByRef MEventRow As DataRow) As Boolean
        Dim strGMTDate As String = ""
        Dim strGMTLastUpdated As String = ""
        Dim iClassId, iTechId As Short
        Dim bAlertCreated As Boolean
        ' Running sum of the normal J, K and L readings. It starts at 0 and is divided by 3 after
        ' the loop for the extra point.
        Dim dModBusAc As Double
        ' Stays 0 unless the extra-point step sets it. The error log prints it.
        Dim iMeasLocId As Short
        Dim CmdString As String
        Dim daMeasLocs As OleDbDataAdapter
        Dim dsMeasLocs As New DataSet
        Dim daMeasEventPoints As OleDbDataAdapter
        Dim dsMeasEventPoints As New DataSet
        Dim dsMeasEvent As New DataSet
        Dim drMeasEvent As DataRow
        Dim daInsMeasEvent As SqlClient.SqlDataAdapter
        Dim dsInsMeasEvent As DataSet
        Dim daInsMeasEventData As SqlClient.SqlDataAdapter
        Dim dsInsMeasEventData As DataSet
        Dim iMeasEventPointCount As Integer
        Dim dbInsMeasEventCmdBuilder As SqlClient.SqlCommandBuilder
        Dim dbInsMeasEventDataCmdBuilder As SqlClient.SqlCommandBuilder
        '******************************************************************************
        '   This function handles standard measurment processing
        '******************************************************************************

        Try
            ' Sets the progress label, and DoEvents lets it repaint before the long Access and SQL
            ' work ties up the UI thread.
            _progressFormInstance.lblProgress.Text = "Inserting AC Standard Test"
            Application.DoEvents()
            ' One clock reading supplies gmt_last_updated, so every row of this test shares it.
            ' gmt_event is the test time converted to GMT and formatted by FormatDate style 5.
            strGMTLastUpdated = Util.clsUtil.GetNowGMT()
            strGMTDate = Util.clsUtil.ConvertToGMT(MEventRow("TestDateTime"), Nothing)
            strGMTDate = Util.clsUtil.FormatDate(strGMTDate, 5)

            bAlertCreated = False

            ' Selects the measurement locations of test type 5 and point type '1' for the section,
            ' sorted by ordering_seq. The second loop reads these rows by position, so this order
            ' has to match the order of the results query.
            CmdString = "SELECT conv_ref_mlocs.AssetId," _
                       & "'AssetUUID'" _
                       & " as [AssetUUID], " _
                       & "conv_ref_mlocs.belmemex_mloc_id, conv_ref_mlocs.meas_loc_id, " _
                       & "conv_ref_mlocs.ml_db_site, conv_ref_mlocs.ml_db_id, " _
                       & "conv_ref_mlocs.ml_type_code, conv_ref_mlocs.meas_loc_site, " _
                       & "conv_ref_point_info.point_type, conv_ref_point_info.point_name " _
                       & "FROM conv_ref_mlocs INNER JOIN conv_ref_point_info ON " _
                       & "(conv_ref_mlocs.section_id = conv_ref_point_info.belmemex_as_sect_id) AND " _
                       & "(conv_ref_mlocs.belmemex_mloc_id = conv_ref_point_info.belmemex_mloc_id) " _
                       & "Where (((conv_ref_point_info.test_type_id) = 5) " _
                       & "And ((conv_ref_point_info.point_type) = '1')) " _
                       & "AND conv_ref_point_info.belmemex_as_sect_id = ?" _
                       & " ORDER BY conv_ref_point_info.ordering_seq"


            daMeasLocs = New OleDbDataAdapter(CmdString, AccessOleConnection)
            ' OleDb binds ? markers by position and ignores the name, so this one value fills the
            ' only ? in the query.
            daMeasLocs.SelectCommand.Parameters.AddWithValue("@SectId", MEventRow("belmemex_as_sect_id"))
            daMeasLocs.Fill(dsMeasLocs, "MeasLocs")

            ' With no locations for the section, the whole conversion is skipped and the function
            ' still returns True.
            If dsMeasLocs.Tables(0).Rows.Count > 0 Then
                ' Joins Test Info and Test Data from the database named in mGlobal_sOrigDB to the
                ' conv_ref mapping tables. The test time is placed in the SQL as an Access #date#
                ' literal written with invariant culture, so the month/day order does not depend
                ' on the machine's locale. KeyVal and AssetId stay as ? parameters.
                CmdString = "SELECT [Test Data].Point, [Test Data].Result, " _
                            & "conv_ref_point_info.eu_db_site, " _
                            & "conv_ref_point_info.eu_db_id, conv_ref_point_info.eu_type_code, " _
                            & "conv_ref_point_info.belmemex_mloc_id, conv_ref_point_info.belmemex_as_sect_id, " _
                            & "[Test Info].Temperature, [Test Info].Voltage, " _
                            & "[Test Info].TestDateTime, [Test Info].Freq, " _
                            & "[Test Info].[Tester ID], conv_ref_mlocs.meas_loc_site, " _
                            & "conv_ref_mlocs.meas_loc_id " _
                            & "FROM (conv_ref_mlocs INNER JOIN conv_ref_Sections ON " _
                            & "conv_ref_mlocs.section_id = conv_ref_Sections.belmemex_as_sect_id) " _
                            & "INNER JOIN ([" & mGlobal_sOrigDB & "].[Test Info] INNER JOIN ([" & mGlobal_sOrigDB & "].[Test Data] INNER JOIN conv_ref_point_info ON " _
                            & "[Test Data].Point = conv_ref_point_info.point_name) ON ([Test Info].TestDateTime = [Test Data].TestDateTime) AND " _
                            & "([Test Info].KeyVal = [Test Data].KeyVal) AND " _
                            & "([Test Info].MtrSection = conv_ref_point_info.wv_section) AND " _
                            & "([Test Info].[Test Type] = conv_ref_point_info.wv_test_type)) ON " _
                            & "(conv_ref_Sections.test_type_id = conv_ref_point_info.test_type_id) AND " _
                            & "(conv_ref_Sections.belmemex_as_sect_id = conv_ref_point_info.belmemex_as_sect_id) AND " _
                            & "(conv_ref_mlocs.belmemex_mloc_id = conv_ref_point_info.belmemex_mloc_id) AND " _
                            & "(conv_ref_mlocs.section_id = conv_ref_point_info.belmemex_as_sect_id) " _
                            & "WHERE ((([Test Data].KeyVal)=?) AND " _
                            & "(([Test Data].TestDateTime)=#" & CDate(MEventRow("TestDateTime")).ToString("MM/dd/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "#) AND " _
                            & "((conv_ref_mlocs.AssetId)=?" _
                            & ")) ORDER BY conv_ref_point_info.ordering_seq"
                'get the inspection date
                strGMTDate = Util.clsUtil.ConvertToGMT(MEventRow("TestDateTime"), Nothing)
                strGMTDate = Util.clsUtil.FormatDate(strGMTDate, 5)

                daMeasEventPoints = New OleDbDataAdapter(CmdString, AccessOleConnection)
                ' These two values must be added in the order their ? markers appear: KeyVal
                ' first, then AssetId. A Nothing argument is sent as an empty string.
                daMeasEventPoints.SelectCommand.Parameters.AddWithValue("@KeyVal", If(MachineNumber, String.Empty))
                daMeasEventPoints.SelectCommand.Parameters.AddWithValue("@AssetId", If(AssetUUId, String.Empty))
                daMeasEventPoints.Fill(dsMeasEventPoints, "MeasEventData")

                ' The first row that reaches an Exit For sets iClassId. If no row does, iClassId
                ' stays 0, and that 0 is what gets stored in lc_belmemex_tech_type_id below.
                For Each drAiPoint As DataRow In dsMeasEventPoints.Tables(0).Rows

                    '======================================
                    'NOTE point will be a field in ABB6 but after check out
                    'will be derived since data1..6 will be sorted by modbushex value at point
                    '= data1=PointA and data2=PointB
                    '======================================

                    If (drAiPoint("point") = "B" Or drAiPoint("point") = "A") Then

                        ' On point A or B, a Result code decides the class directly. -9998 on
                        ' either point, or -999998 on A, gives 1. -9300 or -9953 gives 4. -300,
                        ' -3, -30 or -9999 on B, or -999999 on A, gives 3. An A or B row with any
                        ' other Result sets nothing, and the loop moves on.
                        If drAiPoint("Result") = -9998 Then
                            iClassId = 1
                            Exit For

                        ElseIf drAiPoint("point") = "A" And drAiPoint("Result") = -999998 Then
                            iClassId = 1
                            Exit For
                        ElseIf drAiPoint("Result") = -9300 Or drAiPoint("Result") = -9953 Then
                            iClassId = 4
                            Exit For

                        ElseIf (drAiPoint("point") = "B" And (drAiPoint("Result") = -300 Or _
                            drAiPoint("Result") = -3 Or drAiPoint("Result") = -30 Or _
                            drAiPoint("Result") = -9999)) _
                            Or (drAiPoint("point") = "A" And drAiPoint("Result") = -999999) Then
                            iClassId = 3
                            Exit For

                        End If

                    ElseIf IsDBNull(drAiPoint("Tester ID")) Then
                        ' With no tester recorded, only a voltage of 3500 or more decides the
                        ' class. A lower voltage leaves iClassId unset, and the next row is tried.
                        ' Example: 4160 on a test timed 12/01/2001 gives 4, while the same voltage
                        ' on 11/30/2001 gives 3.
                        If drAiPoint("Voltage") >= 3500 Then
                            If drAiPoint("TestDateTime") > #11/30/2001 11:59:59 PM# Then
                                iClassId = 4
                                Exit For
                            Else
                                iClassId = 3
                                Exit For
                            End If

                        End If

                    ElseIf drAiPoint("Tester ID") Like "*HV" Then
                        ' Like does pattern matching here, so any Tester ID ending in HV
                        ' qualifies. The same end-of-day 11/30/2001 cutoff splits class 4 from
                        ' class 3.
                        If drAiPoint("TestDateTime") > #11/30/2001 11:59:59 PM# Then
                            iClassId = 4
                            Exit For

                        Else
                            iClassId = 3
                            Exit For
                        End If

                    Else
                        ' Any other non-A/B row with a tester ID ends the search with class 1, so
                        ' it wins over any HV row that comes later.
                        iClassId = 1
                        Exit For

                    End If

                Next

                ' The 0 = 1 filter returns no rows but still loads the table schema. That gives
                ' NewRow the meas_event columns and lets the command builder below derive an
                ' INSERT from this SELECT.
                CmdString = "select * from meas_event where 0 = 1"
                daInsMeasEvent = New SqlClient.SqlDataAdapter(CmdString, _sqlConnection)
                dsInsMeasEvent = New DataSet
                daInsMeasEvent.Fill(dsInsMeasEvent, "InsMeasEvent")

                ' Same empty-schema load, for mevent_num_data.
                CmdString = "select * from mevent_num_data where 0 = 1"
                daInsMeasEventData = New SqlClient.SqlDataAdapter(CmdString, _sqlConnection)
                dsInsMeasEventData = New DataSet
                daInsMeasEventData.Fill(dsInsMeasEventData, "InsMeasEventData")

                ' Counts every results row whichever branch it takes, so it stays the index of the
                ' matching MeasLocs row. If the results outnumber the locations,
                ' Rows(iMeasEventPointCount) throws and the function returns False.
                iMeasEventPointCount = 0

                'get meas_loc data
                For Each drAiPoint As DataRow In dsMeasEventPoints.Tables(0).Rows
                    '
                    'NOTE move exceptions before text becasue text takes preference
                    '
                    If (MEventRow("belmemex_as_sect_id") = 1 Or MEventRow("belmemex_as_sect_id") = 2 Or MEventRow("belmemex_as_sect_id") = 8 Or MEventRow("belmemex_as_sect_id") = 6) And drAiPoint(1) = -9999.9 _
                        And (drAiPoint(0) = "G" Or drAiPoint(0) = "H" Or drAiPoint(0) = "I") Then

                        drMeasEvent = dsMeasLocs.Tables(0).Rows(iMeasEventPointCount)

                        'insert point overrange event
                        InsertOverrange(drAiPoint, dsMeasEvent, drMeasEvent, dsInsMeasEvent, dsInsMeasEventData, iClassId, iTechId, AccessOleConnection, strGMTDate, strGMTLastUpdated, AssetOrgSite, AssetUUId, "Std", MachineNumber, ifilenum)

                        'continue with the rest of points because special rules reset each section

                    ElseIf (MEventRow("belmemex_as_sect_id") = 1 Or MEventRow("belmemex_as_sect_id") = 2 Or MEventRow("belmemex_as_sect_id") = 8 Or MEventRow("belmemex_as_sect_id") = 6) And drAiPoint(1) = 99999 _
                        And (drAiPoint(0) = "J" Or drAiPoint(0) = "K" Or drAiPoint(0) = "L") Then

                        'insert overrange point alert
                        'previously did not create alert for brushes only ABB4,5,6
                        If Not bAlertCreated Then

                            ' bAlertCreated allows one InsertException call per test across the
                            ' 99999 and -250 branches, and later matches skip it. It also
                            ' suppresses the averaged extra point after the loop.
                            drMeasEvent = dsMeasLocs.Tables(0).Rows(iMeasEventPointCount)

                            'insert alert
                            InsertException(drAiPoint, drMeasEvent, dsInsMeasEvent, iClassId, iTechId, AccessOleConnection, strGMTDate, strGMTLastUpdated, AssetOrgSite, AssetUUId, 2, drAiPoint("Meas_Loc_Site"), drAiPoint("Meas_Loc_Id"), dsInsMeasEventData, ifilenum, MEventRow("belmemex_as_sect_id"))

                            bAlertCreated = True
                        End If

                    ElseIf (MEventRow("belmemex_as_sect_id") = 1 Or MEventRow("belmemex_as_sect_id") = 2 Or MEventRow("belmemex_as_sect_id") = 8 Or MEventRow("belmemex_as_sect_id") = 6) And drAiPoint(1) = -250 _
                        And (drAiPoint(0) = "J" Or drAiPoint(0) = "K" Or drAiPoint(0) = "L") Then

                        'insert overread point alert
                        If Not bAlertCreated Then

                            'insert alert
                            drMeasEvent = dsMeasLocs.Tables(0).Rows(iMeasEventPointCount)
                            InsertException(drAiPoint, drMeasEvent, dsInsMeasEvent, iClassId, iTechId, AccessOleConnection, strGMTDate, strGMTLastUpdated, AssetOrgSite, AssetUUId, 2, drAiPoint("Meas_Loc_Site"), drAiPoint("Meas_Loc_Id"), dsInsMeasEventData, ifilenum, MEventRow("belmemex_as_sect_id"))

                            bAlertCreated = True
                        End If

                        ' The overrange is inserted for every -250 row, even after an alert
                        ' already exists.
                        drMeasEvent = dsMeasLocs.Tables(0).Rows(iMeasEventPointCount)

                        'insert overrange point alert
                        InsertOverrange(drAiPoint, dsMeasEvent, drMeasEvent, dsInsMeasEvent, dsInsMeasEventData, iClassId, iTechId, AccessOleConnection, strGMTDate, strGMTLastUpdated, AssetOrgSite, AssetUUId, "Std", MachineNumber, ifilenum)

                        'newer logic per the alert value for over and under and text overloading
                    ElseIf (MEventRow("belmemex_as_sect_id") = 1 Or MEventRow("belmemex_as_sect_id") = 2 Or MEventRow("belmemex_as_sect_id") = 8 Or MEventRow("belmemex_as_sect_id") = 6) And (drAiPoint(1) = -100 Or drAiPoint(1) = -5000) _
                        And (drAiPoint(0) = "J" Or drAiPoint(0) = "K" Or drAiPoint(0) = "L") Then

                        drMeasEvent = dsMeasLocs.Tables(0).Rows(iMeasEventPointCount)

                        'insert overrange point alert
                        InsertOverrange(drAiPoint, dsMeasEvent, drMeasEvent, dsInsMeasEvent, dsInsMeasEventData, iClassId, iTechId, AccessOleConnection, strGMTDate, strGMTLastUpdated, AssetOrgSite, AssetUUId, "Std", MachineNumber, ifilenum)

                    ElseIf drAiPoint(1) = -9999.9 And (drAiPoint(0) = "G" Or drAiPoint(0) = "H" Or drAiPoint(0) = "I") Then

                        drMeasEvent = dsMeasLocs.Tables(0).Rows(iMeasEventPointCount)

                        'insert point overrange event
                        InsertOverrange(drAiPoint, dsMeasEvent, drMeasEvent, dsInsMeasEvent, dsInsMeasEventData, iClassId, iTechId, AccessOleConnection, strGMTDate, strGMTLastUpdated, AssetOrgSite, AssetUUId, "Std", MachineNumber, ifilenum)

                    ElseIf drAiPoint(1) < 0 Or (drAiPoint(0) = "D" And drAiPoint(1) = 9999999) Or _
                        ((drAiPoint(0) = "II" Or drAiPoint(0) = "RI") And drAiPoint(1) = 100) Then
                        'per alerts review add in II and RI to do exception all alerts
                        drMeasEvent = dsMeasLocs.Tables(0).Rows(iMeasEventPointCount)

                        'insert point overrange event
                        InsertOverrange(drAiPoint, dsMeasEvent, drMeasEvent, dsInsMeasEvent, dsInsMeasEventData, iClassId, iTechId, AccessOleConnection, strGMTDate, strGMTLastUpdated, AssetOrgSite, AssetUUId, "Std", MachineNumber, ifilenum)

                    Else
                        'if point type is J,K,L (cbs type points)
                        'add the measured value to the mod bus total
                        If dsMeasLocs.Tables(0).Rows(iMeasEventPointCount).Item("point_name") = "J" Then
                            ' Only rows that match none of the codes above reach this Else. The
                            ' J/K/L test reads point_name from the MeasLocs row at the same index,
                            ' not Point from the result row. Example: J=10, K=12 and L=14 sum to
                            ' 36.
                            dModBusAc = dModBusAc + drAiPoint(1)
                        ElseIf dsMeasLocs.Tables(0).Rows(iMeasEventPointCount).Item("point_name") = "K" Then
                            dModBusAc = dModBusAc + drAiPoint(1)
                        ElseIf dsMeasLocs.Tables(0).Rows(iMeasEventPointCount).Item("point_name") = "L" Then
                            dModBusAc = dModBusAc + drAiPoint(1)
                        End If
                        'insert meas_event record
                        drMeasEvent = dsInsMeasEvent.Tables(0).NewRow
                        ' Meas_Loc_Site comes from the argument and Meas_Loc_Id from the result
                        ' row. The ml_ fields come from the MeasLocs row at the same index.
                        drMeasEvent("Meas_Loc_Site") = MeasLocSite
                        drMeasEvent("Meas_Loc_Id") = drAiPoint("Meas_Loc_Id")
                        drMeasEvent("gmt_event") = strGMTDate
                        drMeasEvent("ml_db_site") = dsMeasLocs.Tables(0).Rows(iMeasEventPointCount)("ml_db_site")
                        drMeasEvent("ml_db_id") = dsMeasLocs.Tables(0).Rows(iMeasEventPointCount)("ml_db_id")
                        drMeasEvent("ml_type_code") = dsMeasLocs.Tables(0).Rows(iMeasEventPointCount)("ml_type_code")
                        drMeasEvent("gmt_last_updated") = strGMTLastUpdated
                        drMeasEvent("last_upd_db_site") = mGlobal_iSiteCode
                        drMeasEvent("last_upd_db_id") = mGlobal_iDbId
                        drMeasEvent("rstat_type_code") = 1
                        dsInsMeasEvent.Tables(0).Rows.Add(drMeasEvent)

                        'insert mevent_num_data
                        drMeasEvent = dsInsMeasEventData.Tables(0).NewRow
                        ' This mevent_num_data row shares Meas_Loc_Site, Meas_Loc_Id and gmt_event
                        ' with the meas_event row just added, and it carries the Result as
                        ' data_value.
                        drMeasEvent("Meas_Loc_Site") = MeasLocSite
                        drMeasEvent("Meas_Loc_Id") = drAiPoint("Meas_Loc_Id")
                        drMeasEvent("gmt_event") = strGMTDate
                        drMeasEvent("eu_db_site") = drAiPoint("eu_db_site")
                        drMeasEvent("eu_db_id") = drAiPoint("eu_db_id")
                        drMeasEvent("eu_type_code") = drAiPoint("eu_type_code")
                        drMeasEvent("lc_status") = 0
                        drMeasEvent("data_value") = drAiPoint(1)
                        drMeasEvent("gmt_last_updated") = strGMTLastUpdated
                        drMeasEvent("last_upd_db_site") = mGlobal_iSiteCode
                        drMeasEvent("last_upd_db_id") = mGlobal_iDbId
                        drMeasEvent("rstat_type_code") = 1
                        drMeasEvent("lc_belmemex_class_type_id") = 1
                        ' Every data row gets the single class found by the first loop, or 0 if
                        ' none was found.
                        drMeasEvent("lc_belmemex_tech_type_id") = iClassId
                        dsInsMeasEventData.Tables(0).Rows.Add(drMeasEvent)

                    End If

                    'increment measurement event point counter
                    iMeasEventPointCount = iMeasEventPointCount + 1
                Next


                'Added values for ABB Mod BusAC
                'add it to JKL MeasLoc 125 
                If Not bAlertCreated Then
                    ' The divisor is always 3: the sum of 36 from J=10, K=12 and L=14 becomes 12.
                    dModBusAc = dModBusAc / 3

                    'ABB fix add a measid for the mod bus value of the BELMEMEX section
                    'these secondary pts override the existing ones

                    dsMeasLocs = New DataSet
                    ' dsMeasLocs was just replaced by an empty DataSet. For a section other than
                    ' 1, 2, 6 or 8 it keeps no tables, so the extra point is skipped and the row
                    ' created here is never added.
                    drMeasEvent = dsInsMeasEvent.Tables(0).NewRow
                    drMeasEvent("Meas_Loc_Site") = MeasLocSite

                    ' The section comes from the first results row, so an empty results set throws
                    ' here and the function returns False. Each listed section maps to a fixed
                    ' belmemex_mloc_id: 1 to 125, 2 to 612, 6 to 613 and 8 to 139. Its meas_loc_id
                    ' is then looked up in conv_ref_mlocs.
                    Select Case dsMeasEventPoints.Tables(0).Rows(0)("belmemex_as_sect_id")
                        'for AC dm6 i created some new measurment locations in belmemex for mod bus = 125 BelmeMex id
                        Case 1
                            iMeasLocId = 125
                            CmdString = "Select meas_loc_id from conv_ref_mlocs " _
                                              & "where belmemex_mloc_id = " & iMeasLocId
                            daMeasLocs = New OleDbDataAdapter(CmdString, AccessOleConnection)
                            daMeasLocs.Fill(dsMeasLocs, "MeasLocs")
                        Case 2
                            iMeasLocId = 612
                            CmdString = "Select meas_loc_id from conv_ref_mlocs " _
                                          & "where belmemex_mloc_id = " & iMeasLocId
                            daMeasLocs = New OleDbDataAdapter(CmdString, AccessOleConnection)
                            daMeasLocs.Fill(dsMeasLocs, "MeasLocs")
                        Case 6
                            iMeasLocId = 613
                            CmdString = "Select meas_loc_id from conv_ref_mlocs " _
                                          & "where belmemex_mloc_id = " & iMeasLocId
                            daMeasLocs = New OleDbDataAdapter(CmdString, AccessOleConnection)
                            daMeasLocs.Fill(dsMeasLocs, "MeasLocs")
                        Case 8
                            iMeasLocId = 139
                            CmdString = "Select meas_loc_id from conv_ref_mlocs " _
                                          & "where belmemex_mloc_id = " & iMeasLocId
                            daMeasLocs = New OleDbDataAdapter(CmdString, AccessOleConnection)
                            daMeasLocs.Fill(dsMeasLocs, "MeasLocs")
                    End Select

                    If dsMeasLocs.Tables.Count > 0 Then

                    ' If a listed section has no matching conv_ref_mlocs row, Rows(0) throws and
                    ' control ends in the Catch.
                    drMeasEvent("Meas_Loc_Id") = dsMeasLocs.Tables(0).Rows(0)("Meas_Loc_Id")

                    drMeasEvent("gmt_event") = strGMTDate
                    ' Unlike the per-point rows, ml_db_site, ml_db_id and ml_type_code here are
                    ' fixed constants, not values from a MeasLocs row.
                    drMeasEvent("ml_db_site") = "000003F0066FD34F"
                    drMeasEvent("ml_db_id") = 0
                    drMeasEvent("ml_type_code") = 9
                    drMeasEvent("gmt_last_updated") = strGMTLastUpdated
                    drMeasEvent("last_upd_db_site") = mGlobal_iSiteCode
                    drMeasEvent("last_upd_db_id") = mGlobal_iDbId
                    drMeasEvent("rstat_type_code") = 1
                    dsInsMeasEvent.Tables(0).Rows.Add(drMeasEvent)

                    'insert mevent_num_data
                    drMeasEvent = dsInsMeasEventData.Tables(0).NewRow
                    drMeasEvent("Meas_Loc_Site") = MeasLocSite
                    drMeasEvent("Meas_Loc_Id") = dsMeasLocs.Tables(0).Rows(0)("Meas_Loc_Id")
                    drMeasEvent("gmt_event") = strGMTDate
                    ' The eu_ fields are fixed constants too. data_value is the averaged J/K/L
                    ' value, and the class is the same iClassId used by the per-point rows.
                    drMeasEvent("eu_db_site") = "0000000000000000"
                    drMeasEvent("eu_db_id") = 0
                    drMeasEvent("eu_type_code") = 201
                    drMeasEvent("lc_status") = 0
                    drMeasEvent("data_value") = dModBusAc
                    drMeasEvent("gmt_last_updated") = strGMTLastUpdated
                    drMeasEvent("last_upd_db_site") = mGlobal_iSiteCode
                    drMeasEvent("last_upd_db_id") = mGlobal_iDbId
                    drMeasEvent("rstat_type_code") = 1
                    drMeasEvent("lc_belmemex_class_type_id") = 1
                    drMeasEvent("lc_belmemex_tech_type_id") = iClassId
                    dsInsMeasEventData.Tables(0).Rows.Add(drMeasEvent)
                    End If
                End If

                'do a final update to the mevent/mevent_num_data tables
                dbInsMeasEventCmdBuilder = New SqlClient.SqlCommandBuilder(daInsMeasEvent)
                ' Each builder derives INSERT commands from its adapter's SELECT, which is why the
                ' schemas were loaded from the real tables. Every row added above is in the Added
                ' state, so each one becomes an insert.
                dbInsMeasEventDataCmdBuilder = New SqlClient.SqlCommandBuilder(daInsMeasEventData)

                ' meas_event rows are written before the mevent_num_data rows that share their
                ' Meas_Loc_Site, Meas_Loc_Id and gmt_event, in one transaction: if the second
                ' Update throws, no meas_event rows stay, and the Catch returns False.
                UpdateInOneTransaction(dbInsMeasEventCmdBuilder, dsInsMeasEvent, "InsMeasEvent", dbInsMeasEventDataCmdBuilder, dsInsMeasEventData, "InsMeasEventData")

                ' Reached only when both writes succeed. An exception skips this disposal and the
                ' test event below.
                dsInsMeasEvent.Dispose()
                daInsMeasEvent.Dispose()
                dsInsMeasEventData.Dispose()
                daInsMeasEventData.Dispose()
                dbInsMeasEventCmdBuilder.Dispose()
                dbInsMeasEventDataCmdBuilder.Dispose()
                ' The test event is recorded only after both tables have been written, using the
                ' test time and section taken from MEventRow.
                InsertBelmemexTestEvent(AccessOleConnection, mGlobal_iSiteCode, AssetUUId, MachineNumber, ifilenum, MEventRow("TestDateTime"), True, MEventRow("belmemex_as_sect_id"), 5, 0, 0)
            End If

            Application.DoEvents()
            InsertACStandardTest = True
            Exit Function

        Catch excep As Exception
            InsertACStandardTest = False
            ' Writes to the already open file number ifilenum, using Err, which mirrors the caught
            ' exception. iMeasLocId is printed under the label strAvIndMLoc and is 0 unless the
            ' extra-point step ran. strGMTDate may be empty if the failure came before it was set.
            PrintLine(ifilenum, Now & vbCrLf & "Error Occurred In Function InsertACStandardTest: " & Err.Description & vbCrLf & "Number: " & Err.Number & vbCrLf & "Source: " & Err.Source & vbCrLf & "Machine #: " & MachineNumber & vbCrLf & "strAvIndMLoc = " & iMeasLocId & vbCrLf & "Date: " & strGMTDate & vbCrLf)
        End Try

    End Function


End Class
