' Copies one test from the Access source into two SQL Server tables: belmemex_test_event gets a
' row for each matching Test Info row, and belmemex_test_event_num_data gets one row for each
' measurement point. The code first reads the Test Info rows that conv_ref_Sections maps to the
' requested section and test type. For each of those rows it builds an event row, reads the point
' definitions from the reference tables, and runs a second query whose column list is those point
' names and whose source table depends on the test type. Point values come from a default value,
' from the source column named after the point, or from fixed rules, and test types 2, 3, 12 and
' 15 add extra rows. Both row sets stay in memory and are inserted together at the end. Any
' exception is logged to file number ifilenum and the function returns False.
Option Strict Off
Option Explicit On
Imports System.Data.SqlClient
Imports System.Math
Imports pjtConvert.mGlobal
Imports pjtConvert.mSQLServer
Imports System.Data.OleDb

Partial Public Class clsconvert

    ''' <summary>
    ''' Returns True when the work finishes, including when no Test Info row matched and nothing was
    ''' written, and False after logging an exception. AccessOleConnection must reach both the
    ''' conv_ref tables and the source database named by mGlobal_sOrigDB, and _sqlConnection is the
    ''' target. TestDate is overwritten with its reformatted text. PIOnly only chooses which date
    ''' the error log prints, and PIDADuration is stored only for test types 2 and 3.
    ''' </summary>
    Public Function InsertBelmemexTestEvent(ByRef AccessOleConnection As OleDbConnection, ByRef AssetOrgSite As String, ByRef AssetUUId As String, ByRef MachineNum As String, ByVal ifilenum As Short, ByVal TestDate As String, ByRef PIOnly As Boolean, ByVal BelmeMexSection As Short, Optional ByRef iTestType As Short = 0, Optional ByRef PIDADuration As Short = 0, Optional ByRef DADate As Short = 0) As Boolean
        Dim sGMTEvent As String = ""
        Dim sEventDate As String = ""
        Dim bFirstBelmeMexTestLoc As Boolean
        Dim bPreIPDA As Boolean
        ' iPhaseConfig and iNumSamp are set by the first phase-configuration point and read by
        ' later points, so they carry values from one loop pass to the next.
        Dim iPhaseConfig As Short
        Dim iNumSamp As Short
        Dim sSQL As String
        Dim sConnection As String = ""
        ' dsTestEventInfo holds the matched Test Info rows. dsTestEvents is refilled twice for
        ' each of them: first with the point list, then with the point values.
        Dim dsTestEventInfo As New DataSet
        Dim dsTestEvents As New DataSet
        Dim daTestInfo As OleDbDataAdapter
        Dim iPoint As Short
        Dim iTestClass2 As Short
        ' Set only for test type 12, from the sample count column, and written into the extra
        ' sample-count row after the point loop.
        Dim iNumSamples As Short
        Dim sEventDateTime As String = ""

        Dim CmdbuilderTestEvent As SqlCommandBuilder
        Dim CmdbuilderTestEventNumData As SqlCommandBuilder

        Dim sAgent As String = ""
        Dim sUUID As String = ""

        Dim TestLoc As Short

        Dim PointName As String = ""

        ' Holds the mloc id of the point named Duration. It stays 0 when no such point exists, and
        ' it keeps its last value across loop passes.
        Dim iPDAEventNumber As Short

        ' The label text changes repeatedly during the run. DoEvents lets the progress form
        ' repaint while this long synchronous method holds the UI thread.
        _progressFormInstance.lblProgress.Text = "Inserting BelmeMex Test Data"

        System.Windows.Forms.Application.DoEvents()
        bFirstBelmeMexTestLoc = True
        Try

            If MachineNum.Trim = "031012002022:052897104341".Trim Then
                Dim Stop1 As Boolean = False
            End If

            bPreIPDA = False

            ' Single quotes are doubled so the key can sit inside a quoted literal in the Access
            ' SQL. TestDate is placed between # signs, written month-first as Access reads it.
            Dim sKeyVal As String = Replace(MachineNum, "'", "''")
            TestDate = CDate(TestDate).ToString("MM/dd/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture)

            ' The inner join with conv_ref_Sections keeps only tests whose old section and test
            ' type map to the requested BelmeMex section and test type. A test with no mapping
            ' produces no rows.
            sSQL = "SELECT [Test Info].TestDateTime, [Test Info].MtrSection, [Test Info].Span, [Test Info].[Test Type], " &
            "[Test Info].[Tester ID], [Test Info].[User Initials], [Test Info].Baseline, [Test Info].TestLoc, [Test Info].Temperature, [Test Info].Voltage, " &
            "[Test Info].[Chg Time], [Test Info].Freq, [Test Info].Increment, conv_ref_Sections.test_type_id " &
            "FROM [" & mGlobal_sOrigDB & "].[Test Info] INNER JOIN conv_ref_Sections ON ([Test Info].[Test Type] = conv_ref_Sections.wv_test_type) AND ([Test Info].MtrSection = conv_ref_Sections.wv_section) " &
            "WHERE ((([Test Info].KeyVal)= '" & sKeyVal & "') AND " &
            "(([Test Info].TestDateTime)=#" & TestDate & "#) and conv_ref_sections.belmemex_as_sect_id = " & BelmeMexSection & ") and conv_ref_sections.test_type_id = " & iTestType

            'Create data adapters

            daTestInfo = New OleDbDataAdapter(sSQL, AccessOleConnection)

            'Fill dataset with Test Info entries
            daTestInfo.Fill(dsTestEventInfo, "AccTestInfo")

            ' With no mapped Test Info row, nothing is read from or written to SQL Server and the
            ' function still returns True.
            If dsTestEventInfo.Tables(0).Rows.Count > 0 Then
                ' One timestamp is taken here and written as gmt_last_updated on every event and
                ' data row from this call.
                sGMTEvent = clsUtil.GetNowGMT
                'Fill dataset with tables from SQL Server 

                sConnection = "select * from belmemex_test_event where 0 = 1"
                ' The "0 = 1" filter returns no rows but still fills the table schema, so NewRow
                ' yields rows with the target table's columns. These adapters are also the ones
                ' the command builders use at the end.
                Dim sdaTestEvent As New SqlDataAdapter(sConnection, _sqlConnection)
                Dim dsTestEvent As New DataSet
                sdaTestEvent.Fill(dsTestEvent, "TestEvent")


                Dim NewRow As DataRow


                sConnection = "select * from belmemex_test_event_num_data where 0 = 1"
                Dim sdaTestEventNumData As New SqlDataAdapter(sConnection, _sqlConnection)

                Dim dsTestEventNumData As New DataSet

                sdaTestEventNumData.Fill(dsTestEventNumData, "TestEventData")

                Dim NewRowData As DataRow
                Dim TestInfoRow As DataRow
                Dim Row As DataRow

                ' Each matched Test Info row produces its own event row and its own set of point
                ' rows. All of them go into the same in-memory tables.
                For Each TestInfoRow In dsTestEventInfo.Tables(0).Rows

                    If bFirstBelmeMexTestLoc = True Then

                        ' Maps the BelmeMex section to a test location group, for example section
                        ' 10 gives 2 and section 11 gives 3. A section not listed leaves TestLoc
                        ' unchanged, which is 0 on the first pass.
                        Select Case BelmeMexSection
                            Case 1, 9
                                TestLoc = 1
                            Case 2, 3, 10
                                TestLoc = 2
                            Case 6, 7, 8, 11
                                TestLoc = 3
                            Case 4, 5, 12
                                TestLoc = 4
                        End Select

                        ' Test types 11 through 15 get class 2, so type 13 gives 2, and every
                        ' other type, such as 2, gives 1.
                        Select Case iTestType
                            Case 11, 12, 13, 14, 15
                                iTestClass2 = 2
                            Case Else
                                iTestClass2 = 1
                        End Select
                        ' The stored test_loc_item_id is whatever getTestLoc returns for the
                        ' source row's TestLoc together with the group chosen above.
                        iPoint = getTestLoc(TestInfoRow("TestLoc"), TestLoc, AccessOleConnection)
                        'Convert to GMT Time
                        sEventDateTime = clsUtil.ConvertToGMT(CDate(TestInfoRow("TestDateTime")), Nothing)

                        ' The GMT time is formatted according to the test type. That text becomes
                        ' gmt_event on the event row and on every data row from this pass.
                        sEventDateTime = clsUtil.FormatDate(CDate(sEventDateTime), iTestType)
                        ' Replaces the last character with "1", so text ending in "5" ends in "1"
                        ' instead. This value is used only in the error log, when PIOnly is False.
                        sEventDate = Left(sEventDateTime, Len(sEventDateTime) - 1) & "1"
                        'Ticket #1048894
                        GetAgentID(sAgent, sUUID, TestInfoRow("User Initials"), ifilenum)

                        ' These assignments replace whatever GetAgentID returned, so agent_uuid
                        ' and org_agent_site on the event row always take the administrator
                        ' values.
                        sAgent = Administrator_Org_Agent_Site
                        sUUID = Administrator_Agent_UUID

                        NewRow = dsTestEvent.Tables(0).NewRow

                        NewRow("test_type_id") = iTestType
                        NewRow("asset_org_site") = AssetOrgSite
                        NewRow("asset_UUID") = AssetUUId
                        NewRow("belmemex_as_sect_id") = BelmeMexSection
                        NewRow("gmt_event") = sEventDateTime
                        NewRow("belmemex_tech_class_id") = iTestClass2
                        NewRow("test_loc_item_id") = iPoint
                        ' A baseline equal to "False" is stored as 0, and any other value is
                        ' stored as 1.
                        NewRow("baseline") = IIf(TestInfoRow("baseline") = "False", 0, 1)
                        NewRow("user_initials") = TestInfoRow("User Initials")
                        NewRow("tester_id") = TestInfoRow("Tester ID")
                        NewRow("gmt_last_updated") = sGMTEvent
                        NewRow("rstat_type_code") = 1
                        NewRow("agent_uuid") = sUUID
                        NewRow("org_agent_site") = sAgent

                        dsTestEvent.Tables(0).Rows.Add(NewRow)


                        ' Lists the point_type '2' measurement points defined for this section and
                        ' test type, with their names and mloc ids. Its point names become the
                        ' column list of the next query.
                        sSQL = "SELECT ref_belmemex_meas_loc.belmemex_ml_name, conv_ref_point_info.point_type, " &
                               "conv_ref_point_info.belmemex_as_sect_id, conv_ref_point_info.test_type_id, ref_belmemex_meas_loc.belmemex_mloc_id, " &
                               "conv_ref_point_info.point_name, conv_ref_point_info.eu_db_site, conv_ref_point_info.eu_db_id, " &
                               "conv_ref_point_info.eu_type_code " &
                               "FROM ref_belmemex_meas_loc INNER JOIN conv_ref_point_info " &
                               "ON (ref_belmemex_meas_loc.belmemex_as_sect_id = conv_ref_point_info.belmemex_as_sect_id) AND (ref_belmemex_meas_loc.belmemex_mloc_id = conv_ref_point_info.belmemex_mloc_id) " &
                               "WHERE conv_ref_point_info.belmemex_as_sect_id=" & BelmeMexSection &
                               " AND conv_ref_point_info.test_type_id=" & iTestType &
                               " AND conv_ref_point_info.point_type='2'"
                        ' This query runs through the Access connection, so the reference tables
                        ' must be reachable there. Fill adds to dsTestEvents, which is why the set
                        ' is replaced with an empty one at the end of each pass.
                        daTestInfo = New OleDbDataAdapter(sSQL, AccessOleConnection)
                        daTestInfo.Fill(dsTestEvents, "TestEventInfo")
                        sSQL = "Select "

                        ' Each point name except Duration becomes a bracketed column, for example
                        ' "Select [A],[B],". The trailing comma is taken up by the ordering_seq
                        ' column appended next. Duration only records its mloc id for the extra
                        ' row that types 2 and 3 add.
                        For Each Row In dsTestEvents.Tables(0).Rows
                            If Row("point_name") = "Duration" Then
                                iPDAEventNumber = Row("belmemex_mloc_id")
                            Else
                                sSQL = sSQL & "[" & Row("point_name") & "],"
                            End If
                        Next

                        sSQL = sSQL & " conv_ref_point_info.ordering_seq,"


                        ' Type 14 joins TBL_CURRENT_DATA, 11 joins TBL_ECCENTRICITY, 12
                        ' TBL_START_UP, 13 TBL_POWER_DATA and 15 TBL_DEMOD. Each join matches on
                        ' key and date, so the named point columns are read from that table. Every
                        ' other type reads the point columns from Test Info itself. All branches
                        ' select the reference columns that the loop below reads by name.
                        Select Case iTestType
                            Case 14
                                sSQL = sSQL & "conv_ref_point_info.belmemex_mloc_id, conv_ref_point_info.belmemex_as_sect_id, conv_ref_point_info.eu_db_site, conv_ref_point_info.eu_db_id, conv_ref_point_info.eu_type_code, conv_ref_point_info.test_type_id, conv_ref_point_info.default_value, conv_ref_point_info.wv_section, conv_ref_point_info.point_name FROM (conv_ref_point_info INNER JOIN [" & mGlobal_sOrigDB & "].[Test Info] ON (conv_ref_point_info.wv_section = [Test Info].MtrSection) AND (conv_ref_point_info.wv_test_type = [Test Info].[Test Type])) INNER JOIN [" & mGlobal_sOrigDB & "].TBL_CURRENT_DATA ON ([Test Info].TestDateTime = TBL_CURRENT_DATA.DAT_DATE_TIME) AND ([Test Info].KeyVal = TBL_CURRENT_DATA.TXT_KEY_VAL) WHERE (((conv_ref_point_info.belmemex_as_sect_id)=" & BelmeMexSection & ") AND (([Test Info].KeyVal)='" & sKeyVal & "') AND (([Test Info].TestDateTime)=#" & TestDate & "#) AND ((conv_ref_point_info.point_type)='2'))  and conv_ref_point_info.test_type_id=14"
                                _progressFormInstance.lblProgress.Text = "Inserting Low Res Test"

                            Case 11

                                sSQL = sSQL & "conv_ref_point_info.belmemex_mloc_id, conv_ref_point_info.belmemex_as_sect_id, conv_ref_point_info.eu_db_site, " &
                                       "conv_ref_point_info.eu_db_id, conv_ref_point_info.eu_type_code, conv_ref_point_info.test_type_id, conv_ref_point_info.default_value, " &
                                       "conv_ref_point_info.wv_section, conv_ref_point_info.point_name " &
                                       "FROM (conv_ref_point_info INNER JOIN [" & mGlobal_sOrigDB & "].[Test Info] ON (conv_ref_point_info.wv_section = [Test Info].MtrSection) AND (conv_ref_point_info.wv_test_type = [Test Info].[Test Type])) " &
                                       "INNER JOIN [" & mGlobal_sOrigDB & "].TBL_ECCENTRICITY ON ([Test Info].TestDateTime = TBL_ECCENTRICITY.DAT_DATE_TIME) AND ([Test Info].KeyVal = TBL_ECCENTRICITY.TXT_KEY_VAL) " &
                                       "WHERE (((conv_ref_point_info.belmemex_as_sect_id)=" & BelmeMexSection & ") AND (([Test Info].KeyVal)='" & sKeyVal & "') " &
                                       "AND (([Test Info].TestDateTime)=#" & TestDate & "#) AND ((conv_ref_point_info.point_type)='2'))"
                                _progressFormInstance.lblProgress.Text = "Inserting Eccentricity Test"

                            Case 12
                                sSQL = sSQL & "conv_ref_point_info.belmemex_mloc_id, conv_ref_point_info.belmemex_as_sect_id, conv_ref_point_info.eu_db_site, " &
                                       "conv_ref_point_info.eu_db_id, conv_ref_point_info.eu_type_code, conv_ref_point_info.test_type_id, conv_ref_point_info.default_value, " &
                                       "conv_ref_point_info.wv_section, conv_ref_point_info.point_name " &
                                       "FROM (conv_ref_point_info INNER JOIN [" & mGlobal_sOrigDB & "].[Test Info] ON (conv_ref_point_info.wv_section = [Test Info].MtrSection) AND (conv_ref_point_info.wv_test_type = [Test Info].[Test Type])) " &
                                       "INNER JOIN [" & mGlobal_sOrigDB & "].TBL_START_UP ON ([Test Info].TestDateTime = TBL_START_UP.DAT_DATE_TIME) AND ([Test Info].KeyVal = TBL_START_UP.TXT_KEY_VAL) " &
                                       "WHERE (((conv_ref_point_info.belmemex_as_sect_id)=" & BelmeMexSection & ") AND (([Test Info].KeyVal)='" & sKeyVal & "') " &
                                       "AND (([Test Info].TestDateTime)=#" & TestDate & "#) AND ((conv_ref_point_info.point_type)='2'))"
                                _progressFormInstance.lblProgress.Text = "Inserting Startup Test"
                            Case 13
                                sSQL = sSQL & "conv_ref_point_info.belmemex_mloc_id, conv_ref_point_info.belmemex_as_sect_id, conv_ref_point_info.eu_db_site, " &
                                        "conv_ref_point_info.eu_db_id, conv_ref_point_info.eu_type_code, conv_ref_point_info.test_type_id, conv_ref_point_info.default_value, " &
                                        "conv_ref_point_info.wv_section, conv_ref_point_info.point_name " &
                                        "FROM (conv_ref_point_info INNER JOIN [" & mGlobal_sOrigDB & "].[Test Info] ON (conv_ref_point_info.wv_section = [Test Info].MtrSection) AND (conv_ref_point_info.wv_test_type = [Test Info].[Test Type])) " &
                                        "INNER JOIN [" & mGlobal_sOrigDB & "].TBL_POWER_DATA ON ([Test Info].TestDateTime = TBL_POWER_DATA.DAT_DATE_TIME) AND ([Test Info].KeyVal = TBL_POWER_DATA.TXT_KEY_VAL) " &
                                        "WHERE (((conv_ref_point_info.belmemex_as_sect_id)=" & BelmeMexSection & ") AND (([Test Info].KeyVal)='" & sKeyVal & "') " &
                                        "AND (([Test Info].TestDateTime)=#" & TestDate & "#) AND ((conv_ref_point_info.point_type)='2'))"
                                _progressFormInstance.lblProgress.Text = "Inserting Power Test"

                            Case 15
                                sSQL = sSQL & "conv_ref_point_info.belmemex_mloc_id, conv_ref_point_info.belmemex_as_sect_id, conv_ref_point_info.eu_db_site, " &
                                        "conv_ref_point_info.eu_db_id, conv_ref_point_info.eu_type_code, conv_ref_point_info.test_type_id, conv_ref_point_info.default_value, " &
                                        "conv_ref_point_info.wv_section, conv_ref_point_info.point_name " &
                                        "FROM (conv_ref_point_info INNER JOIN [" & mGlobal_sOrigDB & "].[Test Info] ON (conv_ref_point_info.wv_section = [Test Info].MtrSection) AND (conv_ref_point_info.wv_test_type = [Test Info].[Test Type])) " &
                                        "INNER JOIN [" & mGlobal_sOrigDB & "].TBL_DEMOD ON ([Test Info].TestDateTime = TBL_DEMOD.DAT_DATE_TIME) AND ([Test Info].KeyVal = TBL_DEMOD.TXT_KEY_VAL) " &
                                        "WHERE (((conv_ref_point_info.belmemex_as_sect_id)=" & BelmeMexSection & ") AND (([Test Info].KeyVal)='" & sKeyVal & "') " &
                                        "AND (([Test Info].TestDateTime)=#" & TestDate & "#) AND ((conv_ref_point_info.point_type)='2'))"
                                _progressFormInstance.lblProgress.Text = "Inserting Demod Test"

                            Case Else
                                sSQL = sSQL & "conv_ref_point_info.belmemex_mloc_id, conv_ref_point_info.belmemex_as_sect_id, conv_ref_point_info.eu_db_site, " &
                                              "conv_ref_point_info.eu_db_id, conv_ref_point_info.eu_type_code, conv_ref_point_info.test_type_id, " &
                                              "conv_ref_point_info.default_value, conv_ref_point_info.wv_section, conv_ref_point_info.point_name " &
                                              "FROM conv_ref_point_info INNER JOIN [" & mGlobal_sOrigDB & "].[Test Info] " &
                                              "ON (conv_ref_point_info.wv_test_type = [Test Info].[Test Type]) AND (conv_ref_point_info.wv_section = [Test Info].MtrSection) " &
                                              "WHERE ((([Test Info].KeyVal)='" & sKeyVal & "' and TestDateTime = #" & TestDate & "#) AND ((conv_ref_point_info.point_type)='2')) and conv_ref_point_info.test_type_id = " & iTestType &
                                              " and conv_ref_point_info.belmemex_as_sect_id = " & BelmeMexSection
                                _progressFormInstance.lblProgress.Text = "Inserting MCE Test - " & iTestType

                        End Select

                        ' Replaced before the fill so the value rows don't merge into the
                        ' point-list table filled earlier in this pass.
                        dsTestEvents = New DataSet

                        ' The ordering matters because the phase-configuration rows with
                        ' ordering_seq 2 and 3 read values set by the row with ordering_seq 1.
                        sSQL = sSQL & " order by ordering_seq"
                        daTestInfo = New OleDbDataAdapter(sSQL, AccessOleConnection)
                        daTestInfo.Fill(dsTestEvents, "TestEventInfo")

                        ' Each returned row is one measurement point, carrying both its reference
                        ' data and its source value in the column named after it.
                        For Each Row In dsTestEvents.Tables(0).Rows

                            _progressFormInstance.lblProgress.Text = "Inserting BelmeMex Test Points"

                            PointName = Row("point_name")

                            ' Duration produces no row here. For types 2 and 3 its value is
                            ' written after the loop from PIDADuration.
                            If PointName = "Duration" Then


                            Else
                                ' Each data row gets the same asset, section, test type and
                                ' gmt_event values as the event row built above.
                                NewRowData = dsTestEventNumData.Tables(0).NewRow
                                NewRowData("belmemex_mloc_id") = Row("belmemex_mloc_id")
                                NewRowData("gmt_event") = sEventDateTime
                                NewRowData("asset_org_site") = AssetOrgSite
                                NewRowData("asset_UUID") = AssetUUId
                                NewRowData("belmemex_as_sect_id") = BelmeMexSection
                                NewRowData("test_type_id") = iTestType

                                ' When default_value is present and non-empty it is stored as is.
                                ' When it is empty, the value comes from the source column below.
                                ' When it is null, the Else branch applies the same lookup.
                                If Not IsDBNull(Row("default_value")) Then

                                    If Row("default_value") <> "" Then
                                        NewRowData("data_value") = Row("default_value")
                                    Else

                                        PointName = Row("point_name")

                                        If iTestType = 13 Then
                                            ' For the power test, the first phase-configuration
                                            ' point stores the source value and sets two derived
                                            ' values, for example 4 gives 120 and 2, and 100 gives
                                            ' 0 and 0. The points with ordering_seq 2 and 3 then
                                            ' store those derived values. A value outside the
                                            ' listed cases leaves both from the previous pass.
                                            If PointName = "INT_PHASE_CONFIGURATION" Then
                                                If Row("ordering_seq") = 1 Then
                                                    bPreIPDA = True
                                                    NewRowData("data_value") = Row(PointName)
                                                    Select Case Row(PointName)
                                                        Case 1
                                                            iPhaseConfig = 120
                                                            iNumSamp = 0
                                                        Case 100
                                                            iPhaseConfig = 0
                                                            iNumSamp = 0
                                                        Case 2
                                                            iPhaseConfig = 120
                                                            iNumSamp = 0
                                                        Case 3
                                                            iPhaseConfig = 120
                                                            iNumSamp = 1
                                                        Case 4
                                                            iPhaseConfig = 120
                                                            iNumSamp = 2
                                                        Case 5
                                                            iPhaseConfig = 120
                                                            iNumSamp = 3
                                                    End Select
                                                ElseIf Row("ordering_seq") = 2 Then
                                                    NewRowData("data_value") = iPhaseConfig
                                                ElseIf Row("ordering_seq") = 3 Then
                                                    NewRowData("data_value") = iNumSamp
                                                End If
                                            Else
                                                If Not IsDBNull(Row(PointName)) Then
                                                    If CStr(Row(PointName)) <> "" Then
                                                        NewRowData("data_value") = Row(PointName)
                                                    End If
                                                End If
                                            End If
                                        ElseIf iTestType = 12 Then
                                            ' The sample count is divided by 60 and rounded by
                                            ' CShort to the nearest even value on ties: 600 gives
                                            ' 10, 90 gives 2 and 150 gives 2. The result is stored
                                            ' later in the sample-count row.
                                            iNumSamples = CShort(Row("INT_NUM_SAMP") / 60)
                                            ' For type 12 the source value is copied directly,
                                            ' even when it is null.
                                            NewRowData("data_value") = Row(PointName)
                                        Else
                                            If PointName = "INT_WINDOW_SETTING" Then
                                                ' Outside test types 12 and 13, the window setting
                                                ' point is always stored as 6, whatever the source
                                                ' holds.
                                                NewRowData("data_value") = 6
                                            Else
                                                ' A null or empty source value leaves data_value
                                                ' unset on the new row.
                                                If Not IsDBNull(Row(PointName)) Then
                                                    If CStr(Row(PointName)) <> "" Then
                                                        NewRowData("data_value") = Row(PointName)
                                                    End If
                                                End If
                                            End If

                                        End If
                                    End If

                                Else
                                    ' Same rules as the branch above, applied when default_value
                                    ' is null.
                                    PointName = Row("point_name")
                                    If iTestType = 13 Then
                                        If PointName = "INT_PHASE_CONFIGURATION" Then
                                            If Row("ordering_seq") = 1 Then
                                                bPreIPDA = True
                                                NewRowData("data_value") = Row(PointName)
                                                Select Case Row(PointName)
                                                    Case 1
                                                        iPhaseConfig = 120
                                                        iNumSamp = 0
                                                    Case 100
                                                        iPhaseConfig = 0
                                                        iNumSamp = 0
                                                    Case 2
                                                        iPhaseConfig = 120
                                                        iNumSamp = 0
                                                    Case 3
                                                        iPhaseConfig = 120
                                                        iNumSamp = 1
                                                    Case 4
                                                        iPhaseConfig = 120
                                                        iNumSamp = 2
                                                    Case 5
                                                        iPhaseConfig = 120
                                                        iNumSamp = 3
                                                End Select
                                            ElseIf Row("ordering_seq") = 2 Then
                                                NewRowData("data_value") = iPhaseConfig
                                            ElseIf Row("ordering_seq") = 3 Then
                                                NewRowData("data_value") = iNumSamp
                                            End If
                                        Else
                                            If Not IsDBNull(Row(PointName)) Then
                                                If CStr(Row(PointName)) <> "" Then
                                                    NewRowData("data_value") = Row(PointName)
                                                End If
                                            End If
                                        End If
                                    ElseIf iTestType = 12 Then
                                        iNumSamples = CShort(Row("INT_NUM_SAMP") / 60)
                                        NewRowData("data_value") = Row(PointName)
                                    Else
                                        If PointName = "INT_WINDOW_SETTING" Then
                                            NewRowData("data_value") = 6

                                        Else
                                            If Not IsDBNull(Row(PointName)) Then
                                                If CStr(Row(PointName)) <> "" Then
                                                    NewRowData("data_value") = Row(PointName)
                                                End If
                                            End If
                                        End If

                                    End If

                                End If


                                ' This runs after either branch, so a null noise level is stored
                                ' as 0 even when a default value was used.
                                If IsDBNull(Row(PointName)) And PointName = "SGL_NOISE_LVL" Then
                                    NewRowData("data_value") = 0
                                End If

                                ' Engineering unit columns are copied from the point's reference
                                ' row.
                                NewRowData("eu_db_site") = Row("eu_db_site")
                                NewRowData("eu_db_id") = Row("eu_db_id")
                                NewRowData("eu_type_code") = Row("eu_type_code")
                                NewRowData("gmt_last_updated") = sGMTEvent
                                NewRowData("rstat_type_code") = 1


                                ' The row is only added to the in-memory table here. Nothing
                                ' reaches SQL Server until the update after the loop.
                                dsTestEventNumData.Tables(0).Rows.Add(NewRowData)

                            End If
                        Next

                        ' Types 2 and 3 get one extra row: the Duration point's mloc id with
                        ' PIDADuration as its value, engineering unit type 30 and the fixed site
                        ' text.
                        If iTestType = 2 Or iTestType = 3 Then
                            Dim dataRowNewData1 As DataRow = dsTestEventNumData.Tables(0).NewRow
                            dataRowNewData1("belmemex_mloc_id") = iPDAEventNumber
                            dataRowNewData1("gmt_event") = sEventDateTime
                            dataRowNewData1("test_type_id") = iTestType
                            dataRowNewData1("asset_org_site") = AssetOrgSite
                            dataRowNewData1("asset_UUID") = AssetUUId
                            dataRowNewData1("belmemex_as_sect_id") = BelmeMexSection
                            dataRowNewData1("data_value") = PIDADuration
                            ' The data rows built outside the point loop all use these same fixed
                            ' engineering-unit site and id values.
                            dataRowNewData1("eu_db_site") = "0000000000000000"
                            dataRowNewData1("eu_db_id") = 0
                            dataRowNewData1("eu_type_code") = 30

                            dataRowNewData1("gmt_last_updated") = sGMTEvent
                            dataRowNewData1("rstat_type_code") = 1


                            ' If no Duration point was listed, this row uses the last mloc id
                            ' recorded, which is 0 when none was ever found.
                            dsTestEventNumData.Tables(0).Rows.Add(dataRowNewData1)
                        ElseIf iTestType = 12 Then
                            ' The sample count row maps sections 1, 2 and 8 to their own mloc id.
                            ' For any other section, belmemex_mloc_id is left unset.
                            Dim NewRowData1 As DataRow = dsTestEventNumData.Tables(0).NewRow
                            ' For example, section 2 stores mloc id 2124. The data value is the
                            ' sample count derived from the last type 12 point processed.
                            If BelmeMexSection = 1 Then
                                NewRowData1("belmemex_mloc_id") = 2123
                            ElseIf BelmeMexSection = 2 Then
                                NewRowData1("belmemex_mloc_id") = 2124
                            ElseIf BelmeMexSection = 8 Then
                                NewRowData1("belmemex_mloc_id") = 2125
                            End If
                            NewRowData1("gmt_event") = sEventDateTime
                            NewRowData1("test_type_id") = iTestType
                            NewRowData1("asset_org_site") = AssetOrgSite
                            NewRowData1("asset_UUID") = AssetUUId
                            NewRowData1("belmemex_as_sect_id") = BelmeMexSection
                            ' iNumSamples comes from the last point row of this pass. It stays 0
                            ' if that row never ran.
                            NewRowData1("data_value") = iNumSamples
                            NewRowData1("eu_db_site") = "0000000000000000"
                            NewRowData1("eu_db_id") = 0
                            NewRowData1("eu_type_code") = 30

                            NewRowData1("gmt_last_updated") = sGMTEvent
                            NewRowData1("rstat_type_code") = 1


                            dsTestEventNumData.Tables(0).Rows.Add(NewRowData1)

                        ElseIf iTestType = 15 Then
                            ' inserting the value 1 in belmemex_test_event_num_data for data point "DMD_100001_DATA"

                            Dim dataRowNewData1 As DataRow = dsTestEventNumData.Tables(0).NewRow
                            ' Sections other than 1, 2 and 8 leave belmemex_mloc_id unset on both
                            ' demod rows.
                            If BelmeMexSection = 1 Then
                                ' The two demod rows differ only in mloc id, value (1 then 0) and
                                ' engineering unit type (30 then 69). For example, section 8
                                ' stores mloc ids 2152 and 2155.
                                dataRowNewData1("belmemex_mloc_id") = 2150
                            ElseIf BelmeMexSection = 2 Then
                                dataRowNewData1("belmemex_mloc_id") = 2151
                            ElseIf BelmeMexSection = 8 Then
                                dataRowNewData1("belmemex_mloc_id") = 2152
                            End If

                            dataRowNewData1("gmt_event") = sEventDateTime

                            dataRowNewData1("test_type_id") = iTestType
                            dataRowNewData1("asset_org_site") = AssetOrgSite
                            dataRowNewData1("asset_UUID") = AssetUUId
                            dataRowNewData1("belmemex_as_sect_id") = BelmeMexSection
                            dataRowNewData1("data_value") = 1
                            dataRowNewData1("eu_db_site") = "0000000000000000"
                            dataRowNewData1("eu_db_id") = 0
                            dataRowNewData1("eu_type_code") = 30

                            dataRowNewData1("gmt_last_updated") = sGMTEvent
                            dataRowNewData1("rstat_type_code") = 1


                            dsTestEventNumData.Tables(0).Rows.Add(dataRowNewData1)

                            Dim dataRowNewData2 As DataRow = dsTestEventNumData.Tables(0).NewRow

                            If BelmeMexSection = 1 Then
                                dataRowNewData2("belmemex_mloc_id") = 2153
                            ElseIf BelmeMexSection = 2 Then
                                dataRowNewData2("belmemex_mloc_id") = 2154
                            ElseIf BelmeMexSection = 8 Then
                                dataRowNewData2("belmemex_mloc_id") = 2155
                            End If

                            dataRowNewData2("gmt_event") = sEventDateTime

                            dataRowNewData2("test_type_id") = iTestType
                            dataRowNewData2("asset_org_site") = AssetOrgSite
                            dataRowNewData2("asset_UUID") = AssetUUId
                            dataRowNewData2("belmemex_as_sect_id") = BelmeMexSection
                            dataRowNewData2("data_value") = 0
                            dataRowNewData2("eu_db_site") = "0000000000000000"
                            dataRowNewData2("eu_db_id") = 0
                            dataRowNewData2("eu_type_code") = 69

                            dataRowNewData2("gmt_last_updated") = sGMTEvent
                            dataRowNewData2("rstat_type_code") = 1


                            dsTestEventNumData.Tables(0).Rows.Add(dataRowNewData2)
                        End If

                        ' Cleared so the next pass's point-list fill starts from an empty set
                        ' instead of merging into this pass's value rows.
                        dsTestEvents = New DataSet

                        bFirstBelmeMexTestLoc = True
                    End If

                    ' Keeps the progress form responsive between source rows.
                    System.Windows.Forms.Application.DoEvents()
                Next

                ' The builders derive insert commands from the "0 = 1" select statements. Every
                ' row here is in the Added state, so Update issues only inserts. Event rows are
                ' saved before their measurement rows, in one transaction: if the second Update
                ' throws, no event rows stay stored.
                CmdbuilderTestEvent = New SqlCommandBuilder(sdaTestEvent)


                CmdbuilderTestEventNumData = New SqlCommandBuilder(sdaTestEventNumData)

                ' Both builders must exist before the update so each adapter has insert commands.
                ' The table names passed must match the names given when the tables were filled.
                UpdateInOneTransaction(CmdbuilderTestEvent, dsTestEvent, "TestEvent", CmdbuilderTestEventNumData, dsTestEventNumData, "TestEventData")

                dsTestEventNumData.Dispose()
                sdaTestEventNumData.Dispose()

                dsTestEvent.Dispose()
                sdaTestEvent.Dispose()
                CmdbuilderTestEvent.Dispose()
                CmdbuilderTestEventNumData.Dispose()


            End If


            ' Reached both after a successful insert and when no source rows matched.
            InsertBelmemexTestEvent = True
        Catch ex As Exception
            ' Every failure lands here, whether from a query, a conversion or the insert, and is
            ' written to the already open log file ifilenum. The logged date is whichever of the
            ' two date texts PIOnly selects, and it is still unset if the failure came before the
            ' first event row.
            InsertBelmemexTestEvent = False

            PrintLine(ifilenum, Now() & vbCrLf & "Error Occurred In Function InsertBelmemexTestEvent: " & Err.Description & vbCrLf & "Number: " & Err.Number & vbCrLf & "Source: " & Err.Source & vbCrLf & "Machine #: " & MachineNum & vbCrLf & "Test Type: " & iTestType & vbCrLf & "Test DateTime: " & IIf(PIOnly, sEventDateTime, sEventDate) & vbCrLf)
        End Try
    End Function

End Class
