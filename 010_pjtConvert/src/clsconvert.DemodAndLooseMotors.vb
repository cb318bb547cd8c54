' Copies one machine's demodulation test results and alarm bands, plus the loose motors, from an
' Access source into SQL Server tables. InsertDemodPeak and InsertDemodBand read rows through
' OleDb and build new rows in DataSets whose schema comes from a query that returns no rows. They
' then write those rows back through a SqlCommandBuilder on the same adapter. getLooseMotors
' instead sends parameterized INSERT and UPDATE statements through ExecuteBoundNonQuery, which
' shares the class's _sqlConnection. These three functions update the shared progress label, log
' failures to the file number passed in and return a Boolean.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient

Partial Public Class clsconvert
	
    ''' <summary>
    ''' Writes up to ten peak rows to BelmeMex_spa_peak, one per band whose frequency is set. It
    ''' stops at the first null or zero frequency. Each row takes the first measurement location
    ''' from the MeasLocs query and the test time converted to GMT.
    ''' </summary>
    Public Function InsertDemodPeak(ByRef AccessOleConnection As OleDb.OleDbConnection, ByRef AssetOrgSite As String, ByRef AssetUUId As String, ByRef MachineNumber As String, ByVal ifilenum As Short, ByVal sTime As String) As Boolean

        Dim iCounter As Short
        Dim sGMTValue As String = ""
        Dim sGMTNow As String = ""
        Dim sSQL As String
        Dim ds As New DataSet
        ' Starts at 0 and grows by one per band, so the saved ordering_seq values run 1, 2, 3 and
        ' so on in band order.
        Dim ordering_seq As Short
        Dim ds1 As New DataSet
        Dim ds2 As New DataSet
        Dim dadAcc As OleDb.OleDbDataAdapter
        Dim daAssets As SqlDataAdapter
        Dim sql As String
        Dim dsAssets As DataSet
        Dim dr As DataRow
        Dim cmd As SqlCommandBuilder = Nothing
        Dim cmd2 As SqlCommandBuilder
        Try
            _progressFormInstance.lblProgress.Text = "Inserting Demod Test"
            System.Windows.Forms.Application.DoEvents()
            ' sGMTNow stamps gmt_last_updated on every row. sGMTValue is the test time from sTime,
            ' converted to GMT and formatted with format code 15, and becomes gmt_event.
            sGMTNow = clsUtil.GetNowGMT()
            sGMTValue = clsUtil.ConvertToGMT(CDate(sTime))
            sGMTValue = clsUtil.FormatDate(CDate(sGMTValue), 15)

            ' The loops read this row by column position, so the order matters. Band n's frequency
            ' is at index 2n-2 and its level at 2n-1; for example, band 3 uses indexes 4 and 5.
            sSQL = "SELECT TBL_DEMOD.SGL_BAND1_PEAK_FREQ, " & _
         "TBL_DEMOD.SGL_BAND1_PEAK_LEVEL, " & _
         "TBL_DEMOD.SGL_BAND2_PEAK_FREQ, " & _
         "TBL_DEMOD.SGL_BAND2_PEAK_LEVEL, " & _
         "TBL_DEMOD.SGL_BAND3_PEAK_FREQ, " & _
         "TBL_DEMOD.SGL_BAND3_PEAK_LEVEL, " & _
         "TBL_DEMOD.SGL_BAND4_PEAK_FREQ, " & _
         "TBL_DEMOD.SGL_BAND4_PEAK_LEVEL, " & _
         "TBL_DEMOD.SGL_BAND5_PEAK_FREQ, " & _
         "TBL_DEMOD.SGL_BAND5_PEAK_LEVEL, " & _
         "TBL_DEMOD.SGL_BAND6_PEAK_FREQ, " & _
         "TBL_DEMOD.SGL_BAND6_PEAK_LEVEL, " & _
         "TBL_DEMOD.SGL_BAND7_PEAK_FREQ, " & _
         "TBL_DEMOD.SGL_BAND7_PEAK_LEVEL, " & _
         "TBL_DEMOD.SGL_BAND8_PEAK_FREQ, " & _
         "TBL_DEMOD.SGL_BAND8_PEAK_LEVEL, " & _
         "TBL_DEMOD.SGL_BAND9_PEAK_FREQ, " & _
         "TBL_DEMOD.SGL_BAND9_PEAK_LEVEL, " & _
         "TBL_DEMOD.SGL_BAND10_PEAK_FREQ, " & _
         "TBL_DEMOD.SGL_BAND10_PEAK_LEVEL " & _
         "From [" & mGlobal.mGlobal_sOrigDB & "].TBL_DEMOD " & _
         "WHERE ((TBL_DEMOD.TXT_KEY_VAL)=?) AND ((TBL_DEMOD.DAT_DATE_TIME)=?) order by TBL_DEMOD.DAT_DATE_TIME "

            dadAcc = New OleDb.OleDbDataAdapter(sSQL, AccessOleConnection)
            dadAcc.SelectCommand.Parameters.AddWithValue("?", If(MachineNumber, ""))
            ' OleDb binds "?" markers by position, so the machine number must be added before the
            ' date.
            dadAcc.SelectCommand.Parameters.Add("?", OleDb.OleDbType.Date).Value = CDate(sTime)
            dadAcc.Fill(ds2, "Peaks")
            ' The condition 0 = 1 returns no rows but gives the table its columns. This lets
            ' NewRow build rows and lets the SqlCommandBuilder generate the INSERT.
            sql = "select * from BelmeMex_spa_peak where 0 = 1"
            daAssets = New SqlDataAdapter(sql, _sqlConnection)
            dsAssets = New DataSet
            daAssets.Fill(dsAssets, "InsPeakData")
            sSQL = "SELECT * From [" & mGlobal.mGlobal_sOrigDB & "].DemodBands" & _
            " WHERE ((DemodBands.KeyVal)=?)"
            dadAcc = New OleDb.OleDbDataAdapter(sSQL, AccessOleConnection)
            dadAcc.SelectCommand.Parameters.AddWithValue("?", If(MachineNumber, ""))
            dadAcc.Fill(ds1, "Band")
            sql = "select * from spa_alarm_reg where 0 = 1"
            Dim da As New SqlDataAdapter(sql, _sqlConnection)
            Dim dsAlarms As New DataSet
            da.Fill(dsAlarms, "InsBandData")
            ' Only the first row of this ordered result is used below, so its measurement location
            ' is given to every peak row.
            sSQL = "SELECT conv_ref_mlocs.AssetId, " & _
                   "conv_ref_mlocs.belmemex_mloc_id, " & _
                   "conv_ref_mlocs.meas_loc_id, " & _
                   "conv_ref_mlocs.ml_db_site, " & _
                   "conv_ref_mlocs.ml_db_id, " & _
                   "conv_ref_mlocs.ml_type_code, " & _
                   "conv_ref_mlocs.meas_loc_site " & _
                   "FROM conv_ref_mlocs INNER JOIN conv_ref_point_info ON (conv_ref_mlocs.section_id = conv_ref_point_info.belmemex_as_sect_id) " &
                   "AND (conv_ref_mlocs.belmemex_mloc_id = conv_ref_point_info.belmemex_mloc_id) " & _
                   "WHERE (((conv_ref_point_info.point_type)='4') AND ((conv_ref_point_info.test_type_id)=15))  " & _
                   "ORDER BY conv_ref_point_info.ordering_seq"
            dadAcc = New OleDb.OleDbDataAdapter(sSQL, AccessOleConnection)
            dadAcc.Fill(ds, "MeasLocs")

            ' The body's own increment and Next's step together leave the loop after one pass.
            ' iCounter goes 0, then 1, then 2, which exceeds 1, so only band 1 at columns 0 and 1
            ' is handled here.
            For iCounter = 0 To 1
                ' A zero or null peak frequency ends this test, so later bands are not read even if they
                ' hold values. If no TBL_DEMOD row matched, Rows(0) throws, the error is logged
                ' and False is returned.
                If Not IsDBNull(ds2.Tables(0).Rows(0).Item(iCounter)) AndAlso ds2.Tables(0).Rows(0).Item(iCounter) <> 0 Then
                    dr = dsAssets.Tables(0).NewRow
                    dr("alarm_db_site") = "000003F0066FD34F"
                    dr("alarm_db_id") = 0
                    dr("Meas_Loc_Site") = ds.Tables(0).Rows(0).Item("Meas_Loc_Site")
                    dr("Meas_Loc_Id") = ds.Tables(0).Rows(0).Item("Meas_Loc_Id")
                    dr("ordering_seq") = ordering_seq + 1
                    dr("gmt_event") = sGMTValue
                    ' The level is taken from the column right after the frequency.
                    dr("peak_freq") = ds2.Tables(0).Rows(0).Item(iCounter)
                    dr("peak_level") = ds2.Tables(0).Rows(0).Item(iCounter + 1)
                    dr("gmt_last_updated") = sGMTNow
                    dr("eu_db_site") = "000003F0066FD34F"
                    dr("eu_db_id") = 0
                    dr("eu_type_code") = 3
                    dr("last_upd_db_site") = mGlobal.mGlobal_iSiteCode
                    dr("last_upd_db_id") = mGlobal.mGlobal_iDbId
                    dr("rstat_type_code") = 1
                    dsAssets.Tables(0).Rows.Add(dr)
                Else
                    ' The jump still passes through closeout, so rows already added are saved
                    ' before returning.
                    InsertDemodPeak = True
                    GoTo closeout
                End If
                iCounter = iCounter + 1
                ordering_seq = ordering_seq + 1
            Next iCounter
            ' Band 1 is saved on its own first. Clear then empties the local table so it holds
            ' only bands 2 to 10 for the update at closeout.
            cmd = New SqlCommandBuilder(daAssets)
            daAssets.Update(dsAssets, "InsPeakData")
            dsAssets.Clear()

            ' Together with the increment in the body, iCounter visits 2, 4, … 18. That covers
            ' bands 2 to 10, and band 10 reads its level from column 19.
            For iCounter = 2 To 19
                If Not IsDBNull(ds2.Tables(0).Rows(0).Item(iCounter)) AndAlso ds2.Tables(0).Rows(0).Item(iCounter) <> 0 Then
                    dr = dsAssets.Tables(0).NewRow
                    dr("alarm_db_site") = "000003F0066FD34F"
                    dr("alarm_db_id") = 0
                    dr("Meas_Loc_Site") = ds.Tables(0).Rows(0).Item("Meas_Loc_Site")
                    dr("Meas_Loc_Id") = ds.Tables(0).Rows(0).Item("Meas_Loc_Id")
                    dr("ordering_seq") = ordering_seq + 1
                    dr("gmt_event") = sGMTValue
                    dr("peak_freq") = ds2.Tables(0).Rows(0).Item(iCounter)
                    dr("peak_level") = ds2.Tables(0).Rows(0).Item(iCounter + 1)
                    dr("gmt_last_updated") = sGMTNow
                    dr("eu_db_site") = "000003F0066FD34F"
                    dr("eu_db_id") = 0
                    dr("eu_type_code") = 3
                    dr("last_upd_db_site") = mGlobal.mGlobal_iSiteCode
                    dr("last_upd_db_id") = mGlobal.mGlobal_iDbId
                    dr("rstat_type_code") = 1
                    dsAssets.Tables(0).Rows.Add(dr)
                Else
                    InsertDemodPeak = True
                    GoTo closeout
                End If
                iCounter = iCounter + 1
                ordering_seq = ordering_seq + 1
            Next iCounter
' Reached either after band 10 or from a null or zero frequency. Both paths save the pending rows
' and return True.
closeout:
            cmd2 = New SqlCommandBuilder(daAssets)
            daAssets.Update(dsAssets, "InsPeakData")
            dsAssets.Dispose()
            daAssets.Dispose()
            da.Dispose()
            If cmd IsNot Nothing Then cmd.Dispose()
            System.Windows.Forms.Application.DoEvents()
            Return True

        Catch ex As Exception
            ' Any failure, including an empty TBL_DEMOD or MeasLocs result, logs the Err details
            ' with the machine number and returns False. Rows saved by an earlier Update stay in
            ' the database.
            InsertDemodPeak = False
            FileSystem.PrintLine(ifilenum, Now & vbCrLf & "Error Occurred In Function InsertDemodPeak: " & Err.Description & vbCrLf & "Number: " & Err.Number & vbCrLf & "Source: " & Err.Source & vbCrLf & "Machine #: " & MachineNumber & vbCrLf)
        End Try
    End Function

    ''' <summary>
    ''' Adds one spa_alarm_reg alarm row for each demod band that has a name. Bands are read from
    ''' the machine's DemodBands row in order, and the loop stops at the first band whose name is
    ''' null or blank. Each band's window is its centre frequency plus or minus its tolerance.
    ''' </summary>
    Public Function InsertDemodBand(ByRef MSSQLCon As SqlConnection, ByRef AccessOleConnection As OleDb.OleDbConnection, ByRef dsMeasLocs As DataSet, ByRef MachineNumber As String, ByVal ifilenum As Short, ByRef sTime As String) As Boolean

        Dim strSel1 As String = "", strSel2 As String = "", strSel3 As String = "", strSel4 As String = "", sGMTNow As String = ""
        Dim sSQL As String
        Dim ds As DataSet
        Dim dr As DataRow
        Dim dadAcc As OleDb.OleDbDataAdapter
        Dim iCounter As Short

        Try
            _progressFormInstance.lblProgress.Text = "Inserting Demod Test"
            System.Windows.Forms.Application.DoEvents()
            sGMTNow = clsUtil.GetNowGMT()

            ' Gets an empty table with spa_alarm_reg's columns, so new rows can be built and
            ' inserted by the command builder at closeout.
            Dim sql As String = "select * from spa_alarm_reg where 0 = 1"
            Dim da As New SqlDataAdapter(sql, _sqlConnection)
            Dim ds2 As New DataSet
            da.Fill(ds2, "InsBandData")
            Dim cmd2 As SqlCommandBuilder

            sSQL = "SELECT conv_ref_mlocs.AssetId, " & _
                 "conv_ref_mlocs.belmemex_mloc_id, " & _
                 "conv_ref_mlocs.meas_loc_id, " & _
                 "conv_ref_mlocs.ml_db_site, " & _
                 "conv_ref_mlocs.ml_db_id, " & _
                 "conv_ref_mlocs.ml_type_code, " & _
                 "conv_ref_mlocs.meas_loc_site " & _
                 "FROM conv_ref_mlocs INNER JOIN conv_ref_point_info ON (conv_ref_mlocs.section_id = conv_ref_point_info.belmemex_as_sect_id) " &
                 "AND (conv_ref_mlocs.belmemex_mloc_id = conv_ref_point_info.belmemex_mloc_id) " & _
                 "WHERE (((conv_ref_point_info.point_type)='4') AND ((conv_ref_point_info.test_type_id)=15))  " & _
                 "ORDER BY conv_ref_point_info.ordering_seq"
            dadAcc = New OleDb.OleDbDataAdapter(sSQL, AccessOleConnection)
            ' Fills the caller's dataset, so the caller sees these rows afterward. Meas_Loc_Id
            ' below is read from the first row of this dataset's first table.
            dadAcc.Fill(dsMeasLocs, "MeasLocs")

            'Creates sql string for manual queries on Access 
            sSQL = "SELECT * From [" & mGlobal.mGlobal_sOrigDB & "].DemodBands" & _
                " WHERE ((DemodBands.KeyVal)=?)"
            ds = New DataSet
            dadAcc = New OleDb.OleDbDataAdapter(sSQL, AccessOleConnection)
            dadAcc.SelectCommand.Parameters.AddWithValue("?", If(MachineNumber, ""))
            dadAcc.Fill(ds, "Band")
            ' With no DemodBands row for the machine, nothing is inserted and the function returns
            ' True.
            If ds.Tables(0).Rows.Count <> 0 Then

                For iCounter = 0 To 9
                    ' Column names are built from the band number. For example, iCounter 2 reads
                    ' "3Name", "3CenterFreq", "3Tol" and "3AlarmLevel".
                    strSel1 = CStr((iCounter + 1)) & "Name"
                    strSel2 = CStr((iCounter + 1)) & "CenterFreq"
                    strSel3 = CStr((iCounter + 1)) & "Tol"
                    strSel4 = CStr((iCounter + 1)) & "AlarmLevel"
                    ' A null name and a blank name both end the loop through closeout. Rows added
                    ' for earlier bands are still saved there.
                    If Not IsDBNull(ds.Tables(0).Rows(0).Item(strSel1)) Then
                        If clsUtil.Trim(ds.Tables(0).Rows(0).Item(strSel1)) <> "" Then
                            dr = ds2.Tables(0).NewRow
                            dr("alarm_db_site") = "000003F0066FD34F"
                            dr("alarm_db_id") = 0
                            dr("Meas_Loc_Site") = mGlobal.mGlobal_iSiteCode
                            dr("Meas_Loc_Id") = dsMeasLocs.Tables(0).Rows(0).Item("Meas_Loc_Id")
                            dr("ordering_seq") = iCounter + 1
                            dr("ml_db_site") = "000003F0066FD34F"
                            dr("ml_db_id") = 0
                            dr("ml_type_code") = 180
                            dr("mc_db_site") = "0000000000000000"
                            dr("mc_db_id") = 1
                            dr("mc_type_code") = 2
                            dr("al_db_site") = "000003F0066FD34F"
                            dr("al_db_id") = 0
                            dr("al_type_code") = 3
                            dr("freq_or_order") = "F"
                            ' For example, CenterFreq 120 and Tol 5 give a window from 115 to 125.
                            dr("max_in_hz_or_ord") = ds.Tables(0).Rows(0).Item(strSel2) + ds.Tables(0).Rows(0).Item(strSel3)
                            dr("min_in_hz_or_ord") = ds.Tables(0).Rows(0).Item(strSel2) - ds.Tables(0).Rows(0).Item(strSel3)
                            ' Stores sTime exactly as passed, without the GMT conversion that
                            ' InsertDemodPeak applies to its event time.
                            dr("gmt_alarm_start") = sTime
                            dr("eu_db_site") = "000003F0066FD34F"
                            dr("eu_db_id") = 0
                            dr("eu_type_code") = 3
                            dr("pst_sc_db_site") = "0000000000000000"
                            dr("pst_sc_db_id") = 0
                            dr("pst_sc_type_code") = 2
                            dr("min_amplitude") = 0
                            ' The band's AlarmLevel becomes the upper amplitude limit, and the
                            ' lower limit is fixed at 0.
                            dr("max_amplitude") = ds.Tables(0).Rows(0).Item(strSel4)
                            dr("Name") = ds.Tables(0).Rows(0).Item(strSel1)
                            dr("gmt_last_updated") = sGMTNow
                            dr("last_upd_db_site") = mGlobal.mGlobal_iSiteCode
                            dr("last_upd_db_id") = mGlobal.mGlobal_iDbId
                            dr("rstat_type_code") = 1
                            dr("lc_display_ordering_seq") = iCounter + 1
                            dr("lc_alert_min_amplitude") = 0
                            dr("lc_alert_max_amplitude") = 0
                            dr("lc_alert_db_site") = "0000000000000000"
                            dr("lc_alert_db_id") = 0
                            dr("lc_alert_db_type_code") = 9
                            ds2.Tables(0).Rows.Add(dr)
                        Else
                            InsertDemodBand = True
                            GoTo closeout
                        End If
                    Else
                        InsertDemodBand = True
                        GoTo closeout
                    End If
                Next iCounter
            Else
                InsertDemodBand = True
                GoTo closeout
            End If
            System.Windows.Forms.Application.DoEvents()
            ' Reached only after all ten bands had names. The early exits above set True
            ' themselves before jumping.
            InsertDemodBand = True
closeout:
            ' Every path through the Try, including an empty DemodBands result, reaches this
            ' update.
            cmd2 = New SqlCommandBuilder(da)
            da.Update(ds2, "InsBandData")
        Catch ex As Exception
            ' Errors with numbers -2147217900 or 5 are neither logged nor counted as failures. The
            ' function then returns whatever value was last assigned to it, or False if none was
            ' assigned yet.
            If Err.Number = -2147217900 Or Err.Number = 5 Then
            Else
                InsertDemodBand = False
                FileSystem.PrintLine(ifilenum, Now & vbCrLf & "Error Occurred In Function InsertDemodBand: " & Err.Description & vbCrLf & "Number: " & Err.Number & vbCrLf & "Source: " & Err.Source & vbCrLf & "Machine #: " & MachineNumber & vbCrLf)
            End If

        End Try

    End Function

    ''' <summary>
    ''' Returns the Test_Loc_Item_ID of the BelmeMex_test_loc_items row that matches the two
    ''' arguments. A missing or DBNull wv_testloc gives 1 without a query.
    ''' </summary>
    Function getTestLoc(ByVal wv_testloc As Object, ByVal wv_testtype As Short, ByRef AccessOleConnection As OleDb.OleDbConnection) As Short

        Dim ds As New DataSet
        Dim dadAcc As OleDb.OleDbDataAdapter
        Dim stmtSel As String
        Dim iReturn As Short
        If wv_testloc Is Nothing Then
            iReturn = 1
        ElseIf wv_testloc Is System.DBNull.Value Then
            iReturn = 1
        Else
            stmtSel = "SELECT BelmeMex_test_loc_items.Test_Loc_Item_ID, " & _
            "BelmeMex_test_loc_items.name, " & _
            "BelmeMex_test_loc_items.ordering_seq " & _
            " From BelmeMex_test_loc_items WHERE BelmeMex_test_loc_items.Test_Loc_ID= ? AND BelmeMex_test_loc_items.wv_point = ?"

            dadAcc = New OleDb.OleDbDataAdapter(stmtSel, AccessOleConnection)
            ' OleDb binds by position. Test_Loc_ID is therefore compared with wv_testtype, and
            ' wv_point with wv_testloc.
            dadAcc.SelectCommand.Parameters.AddWithValue("?", wv_testtype)
            dadAcc.SelectCommand.Parameters.AddWithValue("?", wv_testloc)
            dadAcc.Fill(ds, "AccTestLoc")
            ' There is no Try here. If no row matches, or the id does not fit in a Short, the
            ' exception goes to the caller.
            iReturn = CShort(ds.Tables(0).Rows(0).Item("test_loc_item_id"))
        End If
        getTestLoc = iReturn

    End Function

    ''' <summary>
    ''' Places every TreeMotor row with MotParent = 1 on segment sParent. Each row adds an
    ''' asset_on_segment record and sets the asset's active session and severity rank.
    ''' </summary>
    Function getLooseMotors(ByRef sParent As String, ByRef sFolder As String, ByRef sSegment As String, ByRef sSegmentName As String, ByRef AccessOleConnection As OleDb.OleDbConnection, ByVal ifilenum As Short) As Boolean
        Dim sSQL As String
        Dim ds As New DataSet
        Dim ds2 As New DataSet
        Dim dadAcc As OleDb.OleDbDataAdapter
        Dim sGMTNow As String = ""
        Dim sGMTValue As String = ""
        Dim sIns As String = ""
        Dim sInst As String = ""
        Dim sSingleNode As String = ""
        Dim iOrdering_seq As Short
        Dim iConditionCode As Short
        Try
            _progressFormInstance.lblProgress.Text = "Inserting Asset On Segment Data"
            System.Windows.Forms.Application.DoEvents()
            sSQL = "Select * from [" & mGlobal.mGlobal_sOrigDB & "].TreeMotor where MotParent = 1"
            dadAcc = New OleDb.OleDbDataAdapter(sSQL, AccessOleConnection)
            dadAcc.Fill(ds, "Child")
            If ds.Tables(0).Rows.Count > 0 Then
                ' Rows are then processed in the order of the dataset that SetOrder returns.
                ds = SetOrder(ds, "Motor", ifilenum)
                For Each r As DataRow In ds.Tables(0).Rows
                    'Gets the children of a machine
                    ds2 = New DataSet
                    sSQL = "SELECT KeyRefs.asset_uuid, " & _
                           "Machine.DateInst, " & _
                           "Machine.Date FROM KeyRefs INNER JOIN [" & mGlobal.mGlobal_sOrigDB & "].Machine " & _
                           "ON KeyRefs.keyval = Machine.KeyVal " & _
                           "WHERE (((Machine.KeyVal)=?))"

                    dadAcc = New OleDb.OleDbDataAdapter(sSQL, AccessOleConnection)
                    dadAcc.SelectCommand.Parameters.AddWithValue("?", r.Item("KeyVal"))
                    dadAcc.Fill(ds2, "AssetUUID")
                    ' Motors without a matching KeyRefs/Machine row are skipped. They do not use
                    ' up an ordering number, so the numbers placed on the segment stay consecutive
                    ' from 1.
                    If ds2.Tables(0).Rows.Count > 0 Then
                        iOrdering_seq = iOrdering_seq + 1
                        sGMTNow = clsUtil.GetNowGMT()
                        ' The install time is DateInst, but Date is used when DateInst is null or
                        ' empty. Either value is converted to GMT and formatted.
                        If IsDBNull(ds2.Tables(0).Rows(0).Item("DateInst")) Then
                            sGMTValue = clsUtil.ConvertToGMT(ds2.Tables(0).Rows(0).Item("Date"))
                            sGMTValue = clsUtil.FormatDate(CDate(sGMTValue))
                        ElseIf CStr(ds2.Tables(0).Rows(0).Item("DateInst")) = "" Then
                            sGMTValue = clsUtil.ConvertToGMT(ds2.Tables(0).Rows(0).Item("Date"))
                            sGMTValue = clsUtil.FormatDate(CDate(sGMTValue))
                        Else
                            sGMTValue = clsUtil.ConvertToGMT(ds2.Tables(0).Rows(0).Item("DateInst"))
                            sGMTValue = clsUtil.FormatDate(CDate(sGMTValue))
                        End If
                        ' The same random session id goes into the asset_on_segment row and into
                        ' the asset's lc_active_session_id. This links the asset to its
                        ' installation record.
                        Dim sessionId = Random_number(2000000000)
                        Dim sAssetUuid As String = ds2.Tables(0).Rows(0).Item("asset_uuid").ToString()
                        ' The two literal 1s fill lc_install_status_id and rstat_type_code. The
                        ' eleven @p markers match the eleven values passed below, in order.
                        sInst = "@p0, @p1, @p2, @p3, @p4, @p5, @p6, 1, @p7, @p8, @p9, 1, @p10"
                        sIns = "Insert into asset_on_segment (asset_org_site, asset_uuid, segment_site, segment_id, lc_ordering_seq, gmt_installed, lc_session_id, lc_install_status_id, gmt_last_updated, last_upd_db_site, last_upd_db_id, rstat_type_code, segment_uuid) values (" & sInst & ")" & vbCrLf
                        ' segment_uuid comes from getSegmentUUIDFromGlobalDataTable for sParent,
                        ' so that lookup must be able to find the segment.
                        ExecuteBoundNonQuery(sIns, mGlobal.mGlobal_iSiteCode, sAssetUuid, mGlobal.mGlobal_iSiteCode, sParent, iOrdering_seq, sGMTValue, sessionId, sGMTNow, mGlobal.mGlobal_iSiteCode, mGlobal.mGlobal_iDbId, getSegmentUUIDFromGlobalDataTable(sParent))

                        sIns = "Update asset set lc_active_session_id = @p0 where asset_org_site = @p1 and UUID = @p2"
                        ExecuteBoundNonQuery(sIns, sessionId, mGlobal.mGlobal_iSiteCode, sAssetUuid)

                        ' Condition codes 0 to 4 map to ranks -1, 0, 1, 5 and 10; any other code keeps
                        ' rank 0, as in getMotors.
                        iConditionCode = 0
                        Select Case r.Item("CondCode")
                            Case 0
                                iConditionCode = -1
                            Case 1
                                iConditionCode = 0
                            Case 2
                                iConditionCode = 1
                            Case 3
                                iConditionCode = 5
                            Case 4
                                iConditionCode = 10
                        End Select

                        ' Unlike the session update, this statement matches the asset by UUID
                        ' alone, without asset_org_site.
                        sSingleNode = "Update asset set lc_severity_rank = @p0 where UUID = @p1"
                        ExecuteBoundNonQuery(sSingleNode, iConditionCode, sAssetUuid)
                    End If
                    sIns = ""

                Next
            End If
            ' Set only when every motor has been processed. An exception leaves the default False.
            getLooseMotors = True

        Catch ex As Exception
            ' Statements already executed for earlier motors are not rolled back. The log entry
            ' has no machine number because it covers the whole loop.
            FileSystem.PrintLine(ifilenum, Now & vbCrLf & "Error Occurred In Function getLooseMotors: " & Err.Description & vbCrLf & "Number: " & Err.Number & vbCrLf & "Source: " & Err.Source & vbCrLf)
        End Try

    End Function

    Private Function ExecuteBoundNonQuery(ByVal sql As String, ByVal ParamArray values() As Object) As Integer
        Using sqlCmd As New SqlCommand(sql, _sqlConnection)
            For i As Integer = 0 To values.Length - 1
                ' A Nothing value is sent as DBNull, so the column receives SQL NULL.
                sqlCmd.Parameters.AddWithValue("@p" & i, If(values(i), DBNull.Value))
            Next
            ' The connection is opened only if it was closed, and closed again in Finally. A
            ' connection the caller already opened stays open after the call.
            Dim wasClosed As Boolean = (_sqlConnection.State = ConnectionState.Closed)
            If wasClosed Then _sqlConnection.Open()
            Try
                Return sqlCmd.ExecuteNonQuery()
            Finally
                If wasClosed Then _sqlConnection.Close()
            End Try
        End Using
    End Function

End Class
