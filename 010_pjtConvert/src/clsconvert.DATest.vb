' Converts one DA ratio test from the Access source into rows for the SQL measurement tables. The
' Access connection supplies location mappings, the test's readings and its dynamic samples. The
' readings become event and numeric-data rows. The samples become one event and one encoded
' raw-data row. The three SQL adapters start from empty schema-only tables, are filled in memory,
' and are then written together through UpdateInOneTransaction. Option Strict Off is needed
' because DataRow items are compared with numbers, dates and patterns late-bound, without casts.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports Util.Win32Util
Imports System.Data
Imports System.Data.SqlClient
Imports System.Math
Imports Microsoft.VisualBasic.FileIO

Partial Public Class clsconvert

    'Sql versions of the spectrum testdata

#Region "Insert DA Test"

    ''' <summary>
    ''' Returns True when the work completes or when no DA locations are configured, and False after
    ''' any exception, which is logged to file ifilenum. MachineNumber is the KeyVal that ties the
    ''' Test Info and PiDa Testdata rows together. MEventRow must supply TestDateTime,
    ''' belmemex_as_sect_id and test_type_id. Results build up in in-memory DataSets and reach SQL
    ''' Server only at the transactional update near the end, so an exception before that point
    ''' writes none of this method's SQL rows.
    ''' </summary>
    Public Function InsertDATest(ByRef AccessOleConnection As OleDbConnection, ByRef MeasLocSite As String, ByVal MeasLocId As Integer, ByRef AssetOrgSite As String, ByRef AssetUUId As String, ByRef MachineNumber As String, ByRef AssetType As Short, ByVal ifilenum As Short, ByRef MEventRow As DataRow) As Boolean
        'Insert DAratio data into ME tables

        Dim GMTNow As String = ""
        Dim GMTEvent As String = ""
        ' Filled by Raw2Base64. Only element 0 is read afterwards, as the raw_data payload.
        Dim raw() As Object

        Dim sqlString As String
        Dim MeasEventStr As String

        ' NumDataPts and DataRowCount describe the size of the sample block and are written as
        ' max_units and number_of_samples.
        Dim NumDataPts As Short
        Dim ExceptionOccurred As Boolean
        Dim DataRowCount As Short

        ' myDataSet holds the PiDa samples. AxmyDataSet holds location rows and is reused for two
        ' different queries. MAxmyDataSet holds the joined Test Info readings.
        Dim myDataSet As DataSet = New DataSet
        Dim AxmyDataSet As DataSet = New DataSet
        Dim MAxmyDataSet As DataSet = New DataSet

        ' TechType is decided once from the first reading row and stamped on every numeric-data
        ' row. ClassType stays at its default 0 when passed to InsertException.
        Dim TechType As Short
        Dim ClassType As Short


        _progressFormInstance.lblProgress.Text = "Inserting DA Test"
        ' Lets the progress label repaint before the blocking database work starts.
        Application.DoEvents()
        Try
            ' One timestamp is shared as gmt_last_updated by every row this call writes.
            GMTNow = clsUtil.GetNowGMT()

            'Convert from local time to GMT
            GMTEvent = clsUtil.ConvertToGMT(MEventRow.Item("TestDateTime"), Nothing)
            ' GMTEvent is the gmt_event key shared by all event, data and raw rows of this test,
            ' so rows in the three tables line up with each other.
            GMTEvent = clsUtil.FormatDate(GMTEvent, 2) 'Format for Database


            'Step 1:  Select the da measurement location data in the Test Info table

            'Get the da location from the wv database
            sqlString = "SELECT conv_ref_mlocs.AssetId, conv_ref_mlocs.belmemex_mloc_id, conv_ref_mlocs.meas_loc_id, conv_ref_mlocs.ml_db_site, " & _
                  "conv_ref_mlocs.ml_db_id, conv_ref_mlocs.ml_type_code, conv_ref_mlocs.meas_loc_site FROM conv_ref_mlocs INNER JOIN " & _
                  "conv_ref_point_info ON (conv_ref_mlocs.section_id = conv_ref_point_info.belmemex_as_sect_id) AND (conv_ref_mlocs.belmemex_mloc_id = " & _
                  "conv_ref_point_info.belmemex_mloc_id) WHERE (((conv_ref_point_info.point_type)='1') AND ((conv_ref_point_info.test_type_id)=2)) ORDER BY conv_ref_point_info.ordering_seq"

            ' Locations with point type '1' and test type 2. These rows only gate the work below,
            ' and their first row is handed to InsertException.
            Dim DALocDA As New OleDbDataAdapter(sqlString, AccessOleConnection)
            DALocDA.Fill(AxmyDataSet, "MeasLocs")

            ' With no configured locations nothing is written, and the function still returns
            ' True.
            If (AxmyDataSet.Tables(0).Rows.Count > 0) Then

                'Get the da test data in the Test Info table

                sqlString = "SELECT [Test Info].DARatio, [Test Info].Res12, [Test Info].Res13, [Test Info].Res23, " & _
                    "[Test Info].DeviationFactor, [Test Info].AvInductance, ref_belmemex_meas_loc.ml_db_site, ref_belmemex_meas_loc.ml_db_id, " & _
                    "ref_belmemex_meas_loc.ml_type_code, ref_belmemex_meas_loc.belmemex_ml_name, conv_ref_point_info.point_name, conv_ref_mlocs.AssetId," & _
                    " [Test Info].Voltage, [Test Info].[Tester ID], [Test Info].[Test Type],conv_ref_mlocs.meas_loc_site, " & _
                    "conv_ref_mlocs.meas_loc_id, conv_ref_point_info.eu_db_site, conv_ref_point_info.eu_db_id, conv_ref_point_info.eu_type_code " & _
                    "FROM conv_ref_mlocs INNER JOIN ((([" & mGlobal_sOrigDB & "].[Test Info] INNER JOIN conv_ref_Sections ON ([Test Info].MtrSection = conv_ref_Sections.wv_section) " & _
                    "AND ([Test Info].[Test Type] = conv_ref_Sections.wv_test_type)) INNER JOIN conv_ref_point_info ON (conv_ref_Sections.belmemex_as_sect_id = " & _
                    "conv_ref_point_info.belmemex_as_sect_id) AND (conv_ref_Sections.test_type_id = conv_ref_point_info.test_type_id)) " & _
                    "INNER JOIN ref_belmemex_meas_loc ON (conv_ref_point_info.belmemex_as_sect_id = ref_belmemex_meas_loc.belmemex_as_sect_id) " & _
                    "AND (conv_ref_point_info.belmemex_mloc_id = ref_belmemex_meas_loc.belmemex_mloc_id)) ON (conv_ref_mlocs.section_id = " & _
                    "conv_ref_Sections.belmemex_as_sect_id) AND (conv_ref_mlocs.section_id = ref_belmemex_meas_loc.belmemex_as_sect_id) AND " & _
                    "(conv_ref_mlocs.belmemex_mloc_id = ref_belmemex_meas_loc.belmemex_mloc_id) WHERE ((([Test Info].KeyVal)=?) " & _
                    "AND (([Test Info].TestDateTime)=?) AND ((conv_ref_point_info.wv_test_type)=3) " & _
            "AND ((conv_ref_point_info.point_type)='1'))"

                'Get the test info data from the EXPRService database for the da location
                Dim DALocDA2 As New OleDbDataAdapter(sqlString, AccessOleConnection)
                ' OleDb parameters are positional, so they must be added in the order of the ?
                ' marks: KeyVal first, then TestDateTime. A Nothing machine number becomes an
                ' empty string rather than a missing value.
                DALocDA2.SelectCommand.Parameters.AddWithValue("?", If(MachineNumber, String.Empty))
                ' Typed as Date so the equality test against TestDateTime compares dates, not
                ' text.
                DALocDA2.SelectCommand.Parameters.Add("?", OleDbType.Date).Value = MEventRow.Item("TestDateTime")
                DALocDA2.Fill(MAxmyDataSet, "MeasEventData")


                '*****************************************************************************************************************
                'Step 2:  Add a Measurement Event (ME_Test) record for each section id, test type id in the conv_sections table
                '*****************************************************************************************************************
                MeasEventStr = "select * from meas_event where 0 = 1"
                ' "where 0 = 1" returns no rows but does return the table schema. That gives
                ' NewRow the right columns and lets the command builder derive an INSERT later.
                Dim MeasEventDA As SqlDataAdapter = New SqlDataAdapter(MeasEventStr, _sqlConnection)
                Dim MeasEventDS As DataSet = New DataSet

                ' The table names given to Fill here are the names UpdateInOneTransaction is told
                ' to update.
                MeasEventDA.Fill(MeasEventDS, "InsMeasEvent")

                'Add the measurement event data in the measurement event test table
                MeasEventStr = "select * from mevent_num_data where 0 = 1"
                Dim MeasEventDataDA As SqlDataAdapter = New SqlDataAdapter(MeasEventStr, _sqlConnection)
                Dim MeasEventDataDS As DataSet = New DataSet


                MeasEventDataDA.Fill(MeasEventDataDS, "InsMeasEventData")

                'Add the raw data in the me_raw_data_table
                MeasEventStr = "select * from BelmeMex_sp_raw_data where 0 = 1"
                Dim SPRawDataDA As SqlDataAdapter = New SqlDataAdapter(MeasEventStr, _sqlConnection)
                Dim SPRawDataDS As DataSet = New DataSet


                SPRawDataDA.Fill(SPRawDataDS, "InsSPRawData")

                ' Only the first reading row is examined, and if the query returned no rows this
                ' throws and the Catch returns False. Example: Tester ID null, Voltage 4000, event
                ' in 2003 gives 4. The same row with Voltage 2000 gives 1.
                If IsDBNull(MAxmyDataSet.Tables(0).Rows(0).Item("Tester ID")) Then

                    'If the test voltage is greater than 3.5kV rows use the appropriate HV technology
                    If MAxmyDataSet.Tables(0).Rows(0).Item("Voltage") > 3500 Or MAxmyDataSet.Tables(0).Rows(0).Item("Voltage") = 3500 Then
                        ' Events after the last second of 30 Nov 2001 get 4; events on or before
                        ' it get 3. The same cutoff is repeated in the tester-ID branch below.
                        If MEventRow.Item("TestDateTime") > #11/30/2001 11:59:59 PM# Then
                            TechType = 4 ' GPRS
                        Else
                            TechType = 3 ' Leeds & Northup
                        End If
                    Else
                        TechType = 1 ' Miscellaneous
                    End If
                ElseIf MAxmyDataSet.Tables(0).Rows(0).Item("Tester ID") Like "*HV" Then
                    If MEventRow.Item("TestDateTime") > #11/30/2001 11:59:59 PM# Then
                        TechType = 4 ' GPRS
                    Else
                        TechType = 3 ' Leeds & Northup
                    End If
                Else
                    TechType = 1 ' Miscellaneous
                End If

                'INSERT DATA IN THE MEASUREMENT EVENT TEST TABLE
                For Each xMRow As DataRow In MAxmyDataSet.Tables(0).Rows

                    ' Column 0 is DARatio. The values -1 and -2 mark failed readings, which go to
                    ' InsertException with code 1 or 2 instead of becoming numeric data rows.
                    If xMRow.Item(0) = -1 Then
                        InsertException(xMRow, AxmyDataSet.Tables(0).Rows(0), MeasEventDS, TechType, ClassType, AccessOleConnection, (GMTEvent), (GMTNow),
                                        AssetOrgSite, AssetUUId, 1, xMRow.Item("Meas_Loc_Site"), xMRow.Item("Meas_Loc_Id"), MeasEventDataDS, ifilenum, 0)
                        ExceptionOccurred = True
                    ElseIf xMRow.Item(0) = -2 Then
                        InsertException(xMRow, AxmyDataSet.Tables(0).Rows(0), MeasEventDS, TechType, ClassType, AccessOleConnection, (GMTEvent), (GMTNow),
                            AssetOrgSite, AssetUUId, 2, xMRow.Item("Meas_Loc_Site"), xMRow.Item("Meas_Loc_Id"), MeasEventDataDS, ifilenum, 0)
                        ExceptionOccurred = True
                    Else
                        'add a new me_test record to the database table for the dtl location
                        Dim MeasEventRow1 As DataRow = MeasEventDS.Tables(0).NewRow
                        MeasEventRow1.Item("Meas_Loc_Site") = xMRow.Item("Meas_Loc_Site")
                        MeasEventRow1.Item("Meas_Loc_Id") = xMRow.Item("Meas_Loc_Id")
                        MeasEventRow1.Item("gmt_event") = GMTEvent
                        MeasEventRow1.Item("ml_db_site") = xMRow.Item("ml_db_site")
                        MeasEventRow1.Item("ml_db_id") = xMRow.Item("ml_db_id")
                        MeasEventRow1.Item("ml_type_code") = xMRow.Item("ml_type_code")

                        MeasEventRow1.Item("gmt_last_updated") = GMTNow
                        MeasEventRow1.Item("last_upd_db_site") = mGlobal_iSiteCode
                        MeasEventRow1.Item("last_upd_db_id") = mGlobal_iDbId
                        MeasEventRow1.Item("rstat_type_code") = 1
                        ' The row is only added to the in-memory table here; it is inserted at the
                        ' transactional update.
                        MeasEventDS.Tables(0).Rows.Add(MeasEventRow1)


                        'add a new me_test_data record to the database table
                        Dim MeasEventDataRow1 As DataRow = MeasEventDataDS.Tables(0).NewRow
                        MeasEventDataRow1.Item("Meas_Loc_Site") = xMRow.Item("Meas_Loc_Site")
                        MeasEventDataRow1.Item("Meas_Loc_Id") = xMRow.Item("Meas_Loc_Id")
                        MeasEventDataRow1.Item("gmt_event") = GMTEvent
                        MeasEventDataRow1.Item("eu_db_site") = xMRow.Item("eu_db_site")
                        MeasEventDataRow1.Item("eu_db_id") = xMRow.Item("eu_db_id")
                        MeasEventDataRow1.Item("eu_type_code") = xMRow.Item("eu_type_code")

                        MeasEventDataRow1.Item("lc_status") = 0
                        MeasEventDataRow1.Item("data_value") = xMRow.Item(0)
                        MeasEventDataRow1.Item("gmt_last_updated") = GMTNow
                        MeasEventDataRow1.Item("last_upd_db_site") = mGlobal_iSiteCode
                        MeasEventDataRow1.Item("last_upd_db_id") = mGlobal_iDbId
                        MeasEventDataRow1.Item("rstat_type_code") = 1
                        '*** The following columns are not null in database.
                        MeasEventDataRow1.Item("lc_belmemex_class_type_id") = 1
                        MeasEventDataRow1.Item("lc_belmemex_tech_type_id") = TechType
                        MeasEventDataDS.Tables(0).Rows.Add(MeasEventDataRow1)
                    End If
                Next xMRow

                ' A fresh DataSet is needed so that Tables(0) refers to the point-type '2'
                ' locations rather than the earlier result.
                AxmyDataSet = New DataSet

                'Insert the dynamic test data for the da location

                sqlString = "SELECT conv_ref_mlocs.AssetId, conv_ref_mlocs.belmemex_mloc_id, conv_ref_mlocs.meas_loc_id, conv_ref_mlocs.ml_db_site, " & _
                    "conv_ref_mlocs.ml_db_id, conv_ref_mlocs.ml_type_code, conv_ref_mlocs.meas_loc_site FROM conv_ref_mlocs INNER JOIN " & _
                    "conv_ref_point_info ON (conv_ref_mlocs.section_id = conv_ref_point_info.belmemex_as_sect_id) AND (conv_ref_mlocs.belmemex_mloc_id = " & _
                    "conv_ref_point_info.belmemex_mloc_id) WHERE (((conv_ref_mlocs.section_id)= ?) AND ((conv_ref_point_info.test_type_id)=" & _
                    "?) AND " & "((conv_ref_point_info.point_type)='2'))"

                Dim DARptLocDA As New OleDbDataAdapter(sqlString, AccessOleConnection)
                ' Positional again: section id first, then test type id, matching the two ? marks.
                DARptLocDA.SelectCommand.Parameters.AddWithValue("?", MEventRow.Item("belmemex_as_sect_id"))
                DARptLocDA.SelectCommand.Parameters.AddWithValue("?", MEventRow.Item("test_type_id"))
                DARptLocDA.Fill(AxmyDataSet, "MeasLocs")

                myDataSet = New DataSet

                'Get the da data in the Test Info table
                sqlString = "SELECT [PiDa Testdata].Result, [PiDa Testdata].Point FROM ([" & mGlobal_sOrigDB & "].[Test Info] INNER JOIN conv_ref_Sections ON " & _
                    "([Test Info].[Test Type] = conv_ref_Sections.wv_test_type) AND ([Test Info].MtrSection = conv_ref_Sections.wv_section)) " & _
                    "INNER JOIN [" & mGlobal_sOrigDB & "].[PiDa Testdata] ON ([Test Info].TestDateTime = [PiDa Testdata].TestDateTime) AND " & _
                    "([Test Info].KeyVal = [PiDa Testdata].KeyVal) WHERE ((([Test Info].KeyVal)=?) AND (([Test Info].TestDateTime)=" & _
                    "?) " & "AND ((conv_ref_Sections.test_type_id)=3)) " & "ORDER BY [PiDa Testdata].Point"

                ' Samples come back ordered by Point, so the encoded block keeps the sample order.
                ' Result is column 0.
                Dim DADynRunDA As New OleDbDataAdapter(sqlString, AccessOleConnection)
                DADynRunDA.SelectCommand.Parameters.AddWithValue("?", If(MachineNumber, String.Empty))
                DADynRunDA.SelectCommand.Parameters.Add("?", OleDbType.Date).Value = MEventRow.Item("TestDateTime")
                DADynRunDA.Fill(myDataSet, "DynData")

                ' Up to 12 rows is treated as a fixed block of 12 samples and 60 points, even if
                ' fewer rows came back. Example: 8 rows gives 60 and 12, while 20 rows gives 100
                ' and 20.
                If myDataSet.Tables(0).Rows.Count <= 12 Then ' 3 pulses and 4 samples per pulse
                    NumDataPts = 60 '"12 bursts of samples, even though there are 3 pulses and 4 samples/pulse"
                    DataRowCount = 12 '"for now we are using 12 pulses"
                Else
                    NumDataPts = myDataSet.Tables(0).Rows.Count * 5
                    DataRowCount = myDataSet.Tables(0).Rows.Count
                End If

                'Change any value below -2 to 3500 for the da data so that the waveshape can be displayed in EXPRService.
                For Each xMRow As DataRow In myDataSet.Tables(0).Rows
                    ' Results below -2 are replaced with 3500. The sentinels -1 and -2 pass
                    ' through unchanged. Only the in-memory copy changes, not the Access data.
                    If xMRow(0) < -2 Then
                        xMRow(0) = 3500
                    End If
                Next xMRow

                ' raw needs one slot for Raw2Base64 to fill.
                ReDim raw(0)

                '*****************************
                'Convert Access data to base64
                '*****************************
                basRaw2Base64.Raw2Base64(myDataSet, raw, False, False)

                ' ********************************************************
                ' Step 3: insert the measurement event data 
                ' ********************************************************
                ' The data will be inserted
                ' into the waveshape table for display purposes
                ' ********************************************************

                Dim MeasEventDataRow5 As DataRow = MeasEventDS.Tables(0).NewRow
                '*****************************************************************************************
                MeasEventDataRow5.Item("Meas_Loc_Site") = AxmyDataSet.Tables(0).Rows(0).Item("Meas_Loc_Site")
                ' The waveform event uses the first point-type '2' location. If none is
                ' configured, Rows(0) throws and the method returns False before any SQL row is
                ' written.
                MeasEventDataRow5.Item("Meas_Loc_Id") = AxmyDataSet.Tables(0).Rows(0).Item("Meas_Loc_Id")
                MeasEventDataRow5.Item("gmt_event") = GMTEvent
                MeasEventDataRow5.Item("ml_db_site") = AxmyDataSet.Tables(0).Rows(0).Item("ml_db_site")
                MeasEventDataRow5.Item("ml_db_id") = AxmyDataSet.Tables(0).Rows(0).Item("ml_db_id")
                MeasEventDataRow5.Item("ml_type_code") = AxmyDataSet.Tables(0).Rows(0).Item("ml_type_code")

                MeasEventDataRow5.Item("gmt_last_updated") = GMTNow
                MeasEventDataRow5.Item("last_upd_db_site") = mGlobal_iSiteCode
                MeasEventDataRow5.Item("last_upd_db_id") = mGlobal_iDbId
                MeasEventDataRow5.Item("rstat_type_code") = 1
                ' This second event row uses a different location from the reading rows, so its
                ' key does not collide with theirs despite the shared gmt_event.
                MeasEventDS.Tables(0).Rows.Add(MeasEventDataRow5)
                '*****************************************************************************************

                '*****************************************************************************************
                Dim SPRawDataRow As DataRow = SPRawDataDS.Tables(0).NewRow
                ' The raw-data row must repeat the waveform event's location and gmt_event so it
                ' pairs with that event row.
                SPRawDataRow.Item("Meas_Loc_Site") = AxmyDataSet.Tables(0).Rows(0).Item("Meas_Loc_Site")
                SPRawDataRow.Item("Meas_Loc_Id") = AxmyDataSet.Tables(0).Rows(0).Item("Meas_Loc_Id")
                SPRawDataRow.Item("gmt_event") = GMTEvent
                SPRawDataRow.Item("ordering_seq") = 1
                SPRawDataRow.Item("eu_db_site") = "0000000000000000"
                SPRawDataRow.Item("eu_db_id") = 0
                SPRawDataRow.Item("eu_type_code") = 192
                SPRawDataRow.Item("off_units") = 5
                ' max_units and number_of_samples come from the sizing step above, such as 100 and
                ' 20 for 20 sample rows.
                SPRawDataRow.Item("max_units") = NumDataPts
                SPRawDataRow.Item("number_of_samples") = DataRowCount
                SPRawDataRow.Item("x_eu_db_site") = "0000000000000000"
                SPRawDataRow.Item("x_eu_db_id") = 0
                SPRawDataRow.Item("x_eu_type_code") = 30

                '***Insert the converted data into the ADO object***
                'Pass the byteArray back through clsConvert
                byteArray = raw(0)

                SPRawDataRow.Item("raw_data") = byteArray
                SPRawDataRow.Item("gmt_last_updated") = GMTNow
                SPRawDataRow.Item("last_upd_db_site") = mGlobal_iSiteCode
                SPRawDataRow.Item("last_upd_db_id") = mGlobal_iDbId
                SPRawDataRow.Item("rstat_type_code") = 1

                SPRawDataDS.Tables(0).Rows.Add(SPRawDataRow)
                '*****************************************************************************************

                Dim MeasEventBuilder As SqlCommandBuilder
                ' Each builder attaches itself to its adapter and derives INSERT commands from the
                ' schema-only SELECT. They must exist before the update runs, or the adapters have
                ' no commands for the added rows.
                MeasEventBuilder = New SqlCommandBuilder(MeasEventDA)

                Dim MeasEventDataBuilder As SqlCommandBuilder
                MeasEventDataBuilder = New SqlCommandBuilder(MeasEventDataDA)

                Dim SPRawDataBuilder As SqlCommandBuilder
                SPRawDataBuilder = New SqlCommandBuilder(SPRawDataDA)

                ' Events are written first, then the readings and raw data that share their
                ' location and gmt_event, in one transaction, so a failure in a later Update
                ' leaves none of the earlier rows written.
                UpdateInOneTransaction(MeasEventBuilder, MeasEventDS, "InsMeasEvent", MeasEventDataBuilder, MeasEventDataDS, "InsMeasEventData", SPRawDataBuilder, SPRawDataDS, "InsSPRawData")

                'Dispose of the data sets and data adapters.
                MeasEventDS.Dispose()
                ' The adapters are released only after the update has finished with them.
                MeasEventDA.Dispose()
                MeasEventDataDS.Dispose()
                MeasEventDataDA.Dispose()
                SPRawDataDS.Dispose()
                SPRawDataDA.Dispose()

                'Dispose of the command builder
                MeasEventBuilder.Dispose()
                MeasEventDataBuilder.Dispose()
                SPRawDataBuilder.Dispose()

                ' insert the event record and test data for this measurement
                InsertBelmemexTestEvent(AccessOleConnection, mGlobal_iSiteCode, AssetUUId, MachineNumber, ifilenum, MEventRow.Item("TestDateTime"), False, MEventRow.Item("belmemex_as_sect_id"), 2, NumDataPts, 0)
            End If

            Application.DoEvents()
            ' Also reached when no DA locations were found, so True does not guarantee that any
            ' rows were written.
            InsertDATest = True

        Catch ex As Exception
            InsertDATest = False
            ' The Err object reflects the caught exception, so the log line gets its message,
            ' number and source, along with the machine number to identify the failing test.
            PrintLine(ifilenum, Now() & vbCrLf & "Error Occurred In Function InsertDATest: " & Err.Description & vbCrLf & "Number: " & Err.Number & vbCrLf & "Source: " & Err.Source & vbCrLf & "Machine #: " & MachineNumber & vbCrLf)
        End Try
    End Function

#End Region

End Class
