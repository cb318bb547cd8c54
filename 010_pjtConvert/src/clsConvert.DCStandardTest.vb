' Converts one DC standard test event from the Access source database into SQL Server measurement
' event rows. InsertDCStandardTest first reads the measurement locations for the event's section,
' then the matching test data rows, and derives one technique value from those rows. Each data row
' then becomes an overrange row, an exception row, or a plain event row with a numeric data row,
' and is paired by position with a location. The new rows collect in schema-only datasets and are
' saved together through UpdateInOneTransaction before the event key is logged. The function
' relies on class state: _sqlConnection, the progress form and the mGlobal site settings.
Option Strict Off
Option Explicit On
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports pjtUtil.clsUtil

Partial Public Class clsconvert

#Region "TTA Insertions"
    ''' <summary>
    ''' Returns True also when the section has no matching locations, in which case nothing is
    ''' written or logged. Any exception is written to the log file opened as ifilenum and makes it
    ''' return False.
    ''' </summary>
    Public Function InsertDCStandardTest(ByRef AccessOleConnection As OleDbConnection, ByRef MeasLocSite As String, ByVal MeasLocId As Integer, ByRef AssetOrgSite As String, ByRef AssetUUId As String, ByRef MachineNumber As String, ByRef AssetType As Short, ByVal ifilenum As Short, ByRef MEventRow As DataRow) As Boolean
        Dim sNowGMT As String = ""
        Dim sTestDateTime As String = ""
        Dim iTechType As Short
        Dim iDataValue As Short
        Dim sQuery As String
        'These need to be created
        Dim Doc As DataSet = New DataSet
        Dim Dd As DataSet = New DataSet
        Dim ovSet As New DataSet   'Populate with OverRange type 1 and Type 21 values
        Dim drTemp As DataRow
        Dim iTempInteger As Short
        Try
            ' DoEvents lets the progress label repaint during a long conversion.
            _progressFormInstance.lblProgress.Text = "Inserting DC Standard Test"
            Application.DoEvents()
            sNowGMT = GetNowGMT()
            sTestDateTime = ConvertToGMT(CDate(MEventRow.Item("TestDateTime")), Nothing)
            sTestDateTime = FormatDate(CDate(sTestDateTime), 7)  'Remove milliseconds

            'Determine if the Meas Event is a Stator End Winding or Normal
            sQuery = "SELECT conv_ref_mlocs.AssetId, conv_ref_mlocs.belmemex_mloc_id, " _
                    & "conv_ref_mlocs.meas_loc_id, conv_ref_mlocs.ml_db_site, " _
                    & "conv_ref_mlocs.ml_db_id, conv_ref_mlocs.ml_type_code, " _
                    & "conv_ref_mlocs.meas_loc_site, conv_ref_point_info.point_type " _
                    & "FROM conv_ref_mlocs INNER JOIN conv_ref_point_info ON " _
                    & "(conv_ref_mlocs.section_id = conv_ref_point_info.belmemex_as_sect_id) AND " _
                    & "(conv_ref_mlocs.belmemex_mloc_id = conv_ref_point_info.belmemex_mloc_id) " _
                    & "Where (((conv_ref_point_info.test_type_id) = 7) And " _
                    & "((conv_ref_point_info.point_type) = '1')) AND " _
                    & "conv_ref_point_info.belmemex_as_sect_id = " & MEventRow.Item("belmemex_as_sect_id") _
                    & " ORDER BY conv_ref_point_info.ordering_seq"

            ' Loads the locations for test type 7 and point type '1' in the event's section,
            ' ordered by ordering_seq. The data loop below relies on that order. The section id is
            ' joined into the SQL text as it comes from MEventRow.
            Dim dAdapt As New OleDbDataAdapter(sQuery, AccessOleConnection)
            dAdapt.Fill(Doc, "MeasLocs")

            ' The event is skipped entirely when no location rows come back.
            If Doc.Tables(0).Rows.Count > 0 Then
                'Get Meas Event Data we will convert
                sQuery = "SELECT [Test Data].Point, [Test Data].Result, " _
                        & "conv_ref_point_info.eu_db_site, conv_ref_point_info.eu_db_id, " _
                        & "conv_ref_point_info.eu_type_code, conv_ref_point_info.belmemex_mloc_id, conv_ref_point_info.belmemex_as_sect_id, [Test Info].Temperature, " _
                        & "[Test Info].Voltage, " _
                        & "[Test Info].TestDateTime, [Test Info].Freq, " _
                        & "[Test Info].[Tester ID] FROM [" & mGlobal_sOrigDB & "].[Test Info] INNER JOIN ([" _
                        & mGlobal_sOrigDB & "].[Test Data] INNER JOIN conv_ref_point_info ON " _
                        & "[Test Data].Point = conv_ref_point_info.point_name) " _
                        & "ON ([Test Info].TestDateTime = [Test Data].TestDateTime) AND ([Test Info].KeyVal = [Test Data].KeyVal) AND " _
                        & "([Test Info].[Test Type] = conv_ref_point_info.wv_test_type) AND ([Test Info].MtrSection = conv_ref_point_info.wv_section) " _
                        & "WHERE ((([Test Data].KeyVal)=?) AND (([Test Data].TestDateTime)=#" _
                        & CDate(MEventRow.Item("TestDateTime")).ToString("MM/dd/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "#)) ORDER BY conv_ref_point_info.ordering_seq"
                ' The source tables are qualified with mGlobal_sOrigDB. The test time goes in as a
                ' Jet # literal in invariant MM/dd/yyyy form, so the local culture cannot change
                ' how the date is read.
                dAdapt = New OleDbDataAdapter(sQuery, AccessOleConnection)
                ' OleDb binds parameters by position to the ? marker, not by name. The "@KeyVal"
                ' name has no effect, but adding another ? before it would shift the binding.
                dAdapt.SelectCommand.Parameters.AddWithValue("@KeyVal", MachineNumber)
                dAdapt.Fill(Dd, "MeasEventData")
                'Get the Temp
                iTempInteger = CShort(Dd.Tables(0).Rows(0).Item("Temperature"))
                'Determine if Exceeeption
                For Each drTemp In Dd.Tables(0).Rows
                    ' For an A or B row, the first Result that matches a listed value sets the
                    ' technique and ends the loop; any other A or B Result leaves the technique
                    ' unchanged. Every other row sets it and the loop carries on, so the last such
                    ' row wins unless a later A or B match exits first. For example, a row with
                    ' Tester ID "X-HV" dated after the cutoff sets 4, and a later A row with
                    ' -999998 replaces it with 1. If no branch assigns, the value stays 0.
                    If drTemp.Item("point") = "B" Or drTemp.Item("point") = "A" Then
                        If drTemp.Item("Result") = -9998 Then
                            iDataValue = 1
                            Exit For
                        ElseIf drTemp.Item("point") = "A" And drTemp.Item("Result") = -999998 Then
                            iDataValue = 1
                            Exit For
                        ElseIf drTemp.Item("Result") = -9300 Or drTemp.Item("Result") = -9953 Then
                            iDataValue = 4
                            Exit For
                        ElseIf (drTemp.Item("point") = "B" And (drTemp.Item("Result") = -300 Or drTemp.Item("Result") = -3 Or drTemp.Item("Result") = -30 Or drTemp.Item("Result") = -9999)) _
                                Or (drTemp.Item("point") = "A" And drTemp.Item("Result") = -999999) Then
                            iDataValue = 3
                            Exit For
                        End If
                    ElseIf IsDBNull(drTemp.Item("Tester ID")) Then
                        ' A row with no Tester ID and a Voltage below 3500 leaves the technique as
                        ' it was.
                        If drTemp.Item("Voltage") >= 3500 Then
                            If drTemp.Item("TestDateTime") > #11/30/2001 11:59:59 PM# Then
                                iDataValue = 4
                            Else
                                iDataValue = 3
                            End If
                        End If
                    ElseIf drTemp.Item("Tester ID") Like "*HV" Then
                        If drTemp.Item("TestDateTime") > #11/30/2001 11:59:59 PM# Then
                            iDataValue = 4
                        Else
                            iDataValue = 3
                        End If
                    Else
                        iDataValue = 1
                    End If
                Next

                'Setup The Table Adapters
                sQuery = "select * from meas_event where 0 = 1"
                ' The "0 = 1" filter returns no rows and only the table schema. That schema gives
                ' NewRow its columns and lets the command builders generate INSERT commands.
                Dim daMeasEvent As New SqlDataAdapter(sQuery, _sqlConnection)
                Dim dsMeasEvent As New DataSet
                daMeasEvent.Fill(dsMeasEvent, "InsMeasEvent")
                sQuery = "select * from mevent_num_data where 0 = 1"
                Dim daMeasEventData As New SqlDataAdapter(sQuery, _sqlConnection)
                Dim dsMeasEventData As New DataSet
                daMeasEventData.Fill(dsMeasEventData, "InsMeasEventData")

                'Create The Data Rows
                Dim iMeasLocRow As Integer = 0
                ' drTemp(0) is Point and drTemp(1) is Result, by their position in the SELECT, so
                ' reordering those columns breaks every test below. Data row n is paired with
                ' location row n. Both lists are sorted by ordering_seq, and a data row with no
                ' matching location throws and the function returns False. In sections 4 and 5, a
                ' D result of 0 goes to overrange and a G result of 9999.9 goes to exception. In
                ' any section, negative results, D at 9999999, and II or RI at 100 go to
                ' overrange.
                For Each drTemp In Dd.Tables(0).Rows
                    'Determine the Technique Type
                    If (MEventRow.Item("belmemex_as_sect_id") = 4 Or MEventRow.Item("belmemex_as_sect_id") = 5) And drTemp(1) = 0 And drTemp(0) = "D" Then
                        '----Create The Meas Event Overrange Row if no data ------------------------------
                        InsertOverrange(drTemp, ovSet, Doc.Tables(0).Rows(iMeasLocRow), dsMeasEvent, dsMeasEventData, iDataValue, iTechType, AccessOleConnection, _
                                        sTestDateTime, sNowGMT, AssetOrgSite, AssetUUId, "Std", MachineNumber, ifilenum)
                    ElseIf (MEventRow.Item("belmemex_as_sect_id") = 4 Or MEventRow.Item("belmemex_as_sect_id") = 5) And drTemp(1) = 9999.9 And drTemp(0) = "G" Then
                        '----Create The Meas Event Exception Row if no data ------------------------------
                        InsertException(drTemp, Doc.Tables(0).Rows(iMeasLocRow), dsMeasEvent, iDataValue, iTechType, AccessOleConnection, _
                            sTestDateTime, sNowGMT, AssetOrgSite, AssetUUId, 2, CStr(Doc.Tables(0).Rows(iMeasLocRow).Item("Meas_Loc_Site")), _
                            CInt(Doc.Tables(0).Rows(iMeasLocRow).Item("Meas_Loc_Id")), dsMeasEventData, ifilenum, CShort(MEventRow.Item("belmemex_as_sect_id")))
                    ElseIf drTemp(1) < 0 Or (drTemp(0) = "D" And drTemp(1) = 9999999) Or _
                                                ((drTemp(0) = "II" Or drTemp(0) = "RI") And drTemp(1) = 100) Then
                        '----------------------------------------------------------------------------------
                        'Create The Over Range Record For Single Value Points
                        InsertOverrange(drTemp, ovSet, Doc.Tables(0).Rows(iMeasLocRow), dsMeasEvent, dsMeasEventData,
                                        iDataValue, iTechType, AccessOleConnection, sTestDateTime, sNowGMT, AssetOrgSite, AssetUUId,
                                        "Std", MachineNumber, ifilenum)
                    Else
                        'Create The Meas Event Record
                        Dim drEvent As DataRow = dsMeasEvent.Tables(0).NewRow
                        ' The event row takes its location keys from the paired location row. It
                        ' is marked with the current site and database so the target records where
                        ' it came from.
                        drEvent.Item("Meas_Loc_Site") = Doc.Tables(0).Rows(iMeasLocRow).Item("Meas_Loc_Site")
                        drEvent.Item("Meas_Loc_Id") = Doc.Tables(0).Rows(iMeasLocRow).Item("Meas_Loc_Id")
                        drEvent.Item("gmt_event") = sTestDateTime
                        drEvent.Item("ml_db_site") = Doc.Tables(0).Rows(iMeasLocRow).Item("ml_db_site")
                        drEvent.Item("ml_db_id") = Doc.Tables(0).Rows(iMeasLocRow).Item("ml_db_id")
                        drEvent.Item("ml_type_code") = Doc.Tables(0).Rows(iMeasLocRow).Item("ml_type_code")
                        drEvent.Item("gmt_last_updated") = sNowGMT
                        drEvent.Item("last_upd_db_site") = mGlobal_iSiteCode
                        drEvent.Item("last_upd_db_id") = mGlobal_iDbId
                        drEvent.Item("rstat_type_code") = 1
                        dsMeasEvent.Tables(0).Rows.Add(drEvent)

                        'Create The Meas Event Num Data Record
                        Dim drData As DataRow = dsMeasEventData.Tables(0).NewRow
                        ' The same location and gmt_event as the event row link this numeric value
                        ' to that event.
                        drData.Item("Meas_Loc_Site") = Doc.Tables(0).Rows(iMeasLocRow).Item("Meas_Loc_Site")
                        drData.Item("Meas_Loc_Id") = Doc.Tables(0).Rows(iMeasLocRow).Item("Meas_Loc_Id")
                        drData.Item("gmt_event") = sTestDateTime
                        drData.Item("eu_db_site") = drTemp.Item("eu_db_site")
                        drData.Item("eu_db_id") = drTemp.Item("eu_db_id")
                        drData.Item("eu_type_code") = drTemp.Item("eu_type_code")
                        ' Only point G with belmemex_mloc_id 19 is temperature-corrected. For example,
                        ' a result of 100 at 25 °C gives 100 × 1.098 / 1.1704 ≈ 93.81. CShort
                        ' rounds the temperature to a whole degree before this.
                        drData.Item("lc_status") = 0
                        'Temperature Correction For Resistance Measurements
                        If drTemp(0) = "G" And drTemp("belmemex_mloc_id") = 19 Then
                            ' data_value = result x (1 + (0.00392 * Temperature in Degrees C)) / (1.1704)
                            drData.Item("data_value") = drTemp(1) * (1 + (0.00392 * iTempInteger)) / (1.1704)
                        Else
                            ' Every other point stores Result unchanged.
                            drData.Item("data_value") = drTemp(1)
                        End If
                        drData.Item("gmt_last_updated") = sNowGMT
                        drData.Item("last_upd_db_site") = mGlobal_iSiteCode
                        drData.Item("last_upd_db_id") = mGlobal_iDbId
                        drData.Item("rstat_type_code") = 1
                        drData.Item("lc_belmemex_class_type_id") = 1
                        ' Every plain data row of this event gets the single technique value
                        ' worked out by the classification loop.
                        drData.Item("lc_belmemex_tech_type_id") = iDataValue
                        drData.Item("lc_belmemex_class_type_id") = 1
                        drData.Item("lc_belmemex_tech_type_id") = iDataValue

                        dsMeasEventData.Tables(0).Rows.Add(drData)
                    End If
                    ' The counter advances in every branch, so overrange and exception rows also
                    ' use up their paired location.
                    iMeasLocRow = iMeasLocRow + 1
                Next

                ' ----- Save the data. --------------------------------------------------------------------
                ' Build a SqlCommand Builder.
                Dim MeasEventCB As SqlCommandBuilder = New SqlCommandBuilder(daMeasEvent)
                ' The builders must exist before Update so INSERT commands can be generated. Event
                ' rows are saved before num data rows. The two updates share one transaction, so
                ' if the second fails no events stay saved and False is returned.
                Dim MeasEventDataCB As SqlCommandBuilder = New SqlCommandBuilder(daMeasEventData)

                ' Commit the changes.
                UpdateInOneTransaction(MeasEventCB, dsMeasEvent, "InsMeasEvent", MeasEventDataCB, dsMeasEventData, "InsMeasEventData")

                ' Clean up.
                dsMeasEvent.Dispose()
                ' The adapters and builders are released only after the save, because the save
                ' uses their generated commands.
                daMeasEvent.Dispose()
                dsMeasEventData.Dispose()
                daMeasEventData.Dispose()
                MeasEventCB.Dispose()
                MeasEventDataCB.Dispose()

                'Log The Meas Event Key
                InsertBelmemexTestEvent(AccessOleConnection, mGlobal_iSiteCode, AssetUUId, MachineNumber, ifilenum, CStr(MEventRow.Item("TestDateTime")), True, _
                            CShort(MEventRow.Item("belmemex_as_sect_id")), 7, 0, 0)
            End If 'Found Meas Locs to Insert
            ' DoEvents lets the progress form update before control returns to the caller.
            Application.DoEvents()
            Return True
        Catch ex As Exception
            ' Setting the function name gives the return value, so the caller sees False after the
            ' error is logged.
            InsertDCStandardTest = False
            ' Inside this Catch, Err describes the caught exception. The machine number is logged
            ' so the failing event can be found again.
            PrintLine(ifilenum, Now & vbCrLf & "Error Occurred In Function InsertDCStandardTest: " & Err.Description & vbCrLf & "Number: " & Err.Number & vbCrLf & "Source: " & Err.Source & vbCrLf & "Machine #: " & MachineNumber & vbCrLf)
        End Try
    End Function
#End Region


End Class
