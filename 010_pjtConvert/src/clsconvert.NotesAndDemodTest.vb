' Converts records read from an Access source into rows of a SQL Server database through the
' shared _sqlConnection, one machine at a time. InsertNotes copies a machine's TestNotes rows into
' notes, linking each author to an agent row and mapping source section codes to target ones.
' InsertDemodTest reads a demod test's point values and raw waveform data, stages meas_event,
' mevent_num_data and BelmeMex_sp_raw_data rows, and writes them through UpdateInOneTransaction.
' It then hands off to InsertBelmemexTestEvent, InsertDemodBand (only while
' mGlobal_bDemodBandsInserted is False) and InsertDemodPeak. Both functions return False and
' append a report to the open file number ifilenum instead of throwing.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports pjtConvert.clsUtil

Partial Public Class clsconvert

    ''' <summary>
    ''' Inserts one notes row per TestNotes row whose keyval equals MachineNum, returning True only
    ''' when every row is stored. The first failing row stops the loop, and rows already inserted
    ''' stay in the database.
    ''' </summary>
    Public Function InsertNotes(ByRef AccessOleConnection As System.Data.OleDb.OleDbConnection, ByRef MachineNum As String, ByRef AssetUUId As String, ByRef MotorType As Short, ByVal ifilenum As Short) As Boolean

        Dim cmdInsertUser As String = ""
        Dim cmddata As String = ""
        Dim gmtNow As String = ""
        Dim uNotes As String = ""
        Dim newNoteId As Integer
        Dim by_agent_site As String = ""
        Dim bIsSystemNote As Boolean
        Dim testType As Single
        Dim eqMtrSect As Single

        Dim RalronixNotesDS As New DataSet
        Dim agentDS As New DataSet
        Dim da As OleDbDataAdapter
        Dim sa As SqlDataAdapter
        Dim sql As String

        Try
            'Read Notes Table
            sql = "Select * from [" & mGlobal_sOrigDB & "].[TestNotes] where keyval = ? order by user"
            da = New OleDbDataAdapter(sql, AccessOleConnection)
            da.SelectCommand.Parameters.AddWithValue("@keyval", If(MachineNum, ""))
            da.Fill(RalronixNotesDS, "Notes")
            'Read Agent Table
            sql = "Select * from agent"
            ' The whole agent table is loaded once so each note's author can be matched in memory
            ' instead of querying per row.
            sa = New SqlDataAdapter(sql, _sqlConnection)
            sa.Fill(agentDS, "Agents")

            ' One timestamp is taken for the whole run, so every note gets the same gmt_stored and
            ' gmt_last_updated.
            gmtNow = GetNowGMT()

            For Each foundrow As DataRow In RalronixNotesDS.Tables(0).Rows
                ' Each note gets a new id from Random_number with bound 2000000000.
                newNoteId = Random_number(2000000000)
                bIsSystemNote = False

                'Need link to which user enter note 
                by_agent_site = CStr(UCase(Trim(foundrow("User"))))

                Dim drFound As DataRow = Nothing
                ' Apostrophes in the user name are doubled so the DataTable filter expression
                ' stays well formed. When several agents share the name, the first match is used.
                Dim agentRows() As DataRow = agentDS.Tables(0).Select("name = '" & Replace(by_agent_site, "'", "''") & "'")
                If agentRows.Length > 0 Then drFound = agentRows(0)

                If Not IsDBNull(foundrow("notes")) Then
                    uNotes = CStr(Trim(foundrow("notes")))
                Else
                    uNotes = ""
                End If

                ' Any positive source test type becomes note type 1, and zero or less becomes 0.
                ' The subject check below can override this: a note of test type 3 with subject
                ' "Warning Levels Change" ends as type 7 and is flagged as a system note.
                If foundrow("test type") > 0 Then
                    testType = 1
                Else
                    testType = 0
                End If

                Select Case foundrow("subject")
                    Case "Condition Code Change"
                        testType = 8
                        bIsSystemNote = True
                    Case "Warning Levels Change"
                        testType = 7
                        bIsSystemNote = True
                End Select

                ' Maps source section codes to target section ids, for example 31 to 8 and 45 to
                ' 4. Code 51 depends on MotorType: MotorType 2 gives 2, and any motor type outside
                ' 1 to 3 gives 12. eqMtrSect is not reset per row, so a code not listed here keeps
                ' the previous row's value, which is 0 on the first row.
                Select Case foundrow("MtrSection")
                    Case 11
                        eqMtrSect = 1
                    Case 21
                        eqMtrSect = 2
                    Case 22
                        eqMtrSect = 3
                    Case 31
                        eqMtrSect = 8
                    Case 32
                        eqMtrSect = 6
                    Case 33
                        eqMtrSect = 7
                    Case 44
                        eqMtrSect = 5
                    Case 45
                        eqMtrSect = 4
                    Case 51
                        Select Case MotorType
                            Case 1
                                eqMtrSect = 1 'AC step rotor 1 = Rotor
                            Case 2
                                eqMtrSect = 2 'DC 2 = Armature
                            Case 3
                                eqMtrSect = 8 'PMAC 8 = Stator
                            Case Else
                                eqMtrSect = 12 'Unknown
                        End Select
                    Case 0
                        eqMtrSect = 0 'Unknown
                End Select

                'Eliminate the character apostrophe 
                uNotes = Replace(uNotes, "'", Chr(180))

                ' Site values are built by concatenating with an empty string, so the numeric site
                ' code is sent as text.
                Dim siteCode As String = "" & mGlobal_iSiteCode
                ' Only an ordinary note's user needs a matching agent row. Otherwise drFound is
                ' Nothing and the function ends in the
                ' Catch.
                Dim byAgentSite As String = "" & If(bIsSystemNote, "000003F0066FD34F", drFound("org_agent_site"))
                Dim byAgentUuid As String = "" & If(bIsSystemNote, "0", drFound("agent_uuid").ToString)
                ' The note's own date is used for both gmt_note and gmt_event.
                Dim noteDate As String = "" & foundrow("Date")

                cmdInsertUser = "Insert into notes (asset_org_site, asset_uuid, note_site, note_id, by_agent_site, by_agent_uuid, note_type_id, gmt_note, gmt_event, subject, note_text, gmt_stored, belmemex_as_sect_id, gmt_last_updated, last_upd_db_site, last_upd_db_id, rstat_type_code) values (@asset_org_site, @asset_uuid, @note_site, @note_id, @by_agent_site, @by_agent_uuid, @note_type_id, @gmt_note, @gmt_event, @subject, @note_text, @gmt_stored, @belmemex_as_sect_id, @gmt_last_updated, @last_upd_db_site, @last_upd_db_id, 1)" & vbCrLf
                Using cmdNote As New SqlCommand(cmdInsertUser, _sqlConnection)
                    cmdNote.Parameters.AddWithValue("@asset_org_site", siteCode)
                    cmdNote.Parameters.AddWithValue("@asset_uuid", If(AssetUUId, ""))
                    cmdNote.Parameters.AddWithValue("@note_site", siteCode)
                    cmdNote.Parameters.AddWithValue("@note_id", newNoteId)
                    cmdNote.Parameters.AddWithValue("@by_agent_site", byAgentSite)
                    cmdNote.Parameters.AddWithValue("@by_agent_uuid", byAgentUuid)
                    cmdNote.Parameters.AddWithValue("@note_type_id", testType)
                    cmdNote.Parameters.AddWithValue("@gmt_note", noteDate)
                    cmdNote.Parameters.AddWithValue("@gmt_event", noteDate)
                    cmdNote.Parameters.AddWithValue("@subject", "" & foundrow("subject"))
                    cmdNote.Parameters.AddWithValue("@note_text", If(uNotes, ""))
                    cmdNote.Parameters.AddWithValue("@gmt_stored", If(gmtNow, ""))
                    cmdNote.Parameters.AddWithValue("@belmemex_as_sect_id", eqMtrSect)
                    cmdNote.Parameters.AddWithValue("@gmt_last_updated", If(gmtNow, ""))
                    cmdNote.Parameters.AddWithValue("@last_upd_db_site", siteCode)
                    cmdNote.Parameters.AddWithValue("@last_upd_db_id", mGlobal_iDbId)

                    ' The connection is opened only when it is closed and closed again only when
                    ' it was opened here, so a caller that holds it open keeps it open.
                    Dim openedHere As Boolean = (_sqlConnection.State = ConnectionState.Closed)
                    If openedHere Then _sqlConnection.Open()
                    Try
                        cmdNote.ExecuteNonQuery()
                    Finally
                        If openedHere Then _sqlConnection.Close()
                    End Try
                End Using
                ' The command text is cleared after each insert, so the error log shows text only
                ' when the failure happens after it is built for the current row.
                cmdInsertUser = ""
                cmddata = ""
            Next

            InsertNotes = True
        Catch ex As Exception
            InsertNotes = False

            ' The report goes to the file already open under ifilenum, using the legacy Err
            ' object, which reflects the caught exception.
            PrintLine(ifilenum, Now & vbCrLf & "Error Occurred In Function InsertNotes: " & Err.Description & vbCrLf & "Number: " & Err.Number & vbCrLf & "Source: " & Err.Source & vbCrLf & "cmdInsertUser: " & cmdInsertUser & vbCrLf)
        End Try
    End Function

    ''' <summary>
    ''' Converts one demod measurement event, identified by MEventRow's TestDateTime and
    ''' belmemex_as_sect_id, into target rows. When no point_type '1' demod locations exist for the
    ''' section, nothing is written and the function still returns True.
    ''' </summary>
    Public Function InsertDemodTest(ByRef AccessOleConnection As System.Data.OleDb.OleDbConnection, ByRef MeasLocSite As String, ByVal MeasLocId As String, ByRef AssetOrgSite As String, ByRef AssetUUId As String, ByRef MachineNumber As String, ByRef AssetType As Short, ByVal ifilenum As Short, ByRef MEventRow As DataRow) As Boolean

        Dim gmtNow As String = ""
        Dim gmtEvent As String = ""
        Dim dpIncrement As Short
        Dim effectiveBand As Short
        Dim spCounter As Integer
        Dim NumSampBegin As String = ""
        Dim timeDiff As Single
        Dim sqlSelect As String

        Dim MeasLocsDS As New DataSet
        Dim MEventDS As New DataSet
        Dim DynamicDS As New DataSet

        Dim da As OleDbDataAdapter
        Dim saMevent As SqlDataAdapter
        Dim saMeventData As SqlDataAdapter
        Dim saSPData As SqlDataAdapter
        Dim orow As DataRow
        Dim arr() As Object

        Dim pPointType As Boolean

        Dim spRow As DataRow

        Try
            ' Updating the label and pumping messages keeps the progress form repainting during
            ' the long conversion.
            _progressFormInstance.lblProgress.Text = "Inserting Demod Test"
            Application.DoEvents()

            gmtNow = GetNowGMT()

            'get measurement event gmt
            gmtEvent = ConvertToGMT(MEventRow.Item("TestDateTime"), Nothing)
            ' The event time is converted to GMT and then formatted with style 15. That string is
            ' the gmt_event on every row staged below.
            gmtEvent = FormatDate(gmtEvent, 15)
            ' Selects the demod (test type 15) point_type '1' locations for the event's section,
            ' ordered by ordering_seq. The point-value query below uses the same ordering, so row
            ' k of each result refers to the same point.
            sqlSelect = "SELECT conv_ref_mlocs.AssetId, conv_ref_mlocs.belmemex_mloc_id, conv_ref_mlocs.meas_loc_id, conv_ref_mlocs.ml_db_site, conv_ref_mlocs.ml_db_id, conv_ref_mlocs.ml_type_code, conv_ref_mlocs.meas_loc_site, conv_ref_point_info.point_type FROM conv_ref_mlocs INNER JOIN conv_ref_point_info ON (conv_ref_mlocs.section_id = conv_ref_point_info.belmemex_as_sect_id) AND (conv_ref_mlocs.belmemex_mloc_id = conv_ref_point_info.belmemex_mloc_id) Where (((conv_ref_point_info.test_type_id) = 15) And ((conv_ref_point_info.point_type) = '1')) AND conv_ref_point_info.belmemex_as_sect_id = " & MEventRow.Item("belmemex_as_sect_id") & " ORDER BY conv_ref_point_info.ordering_seq"

            da = New OleDbDataAdapter(sqlSelect, AccessOleConnection)
            da.Fill(MeasLocsDS, "MeasLocs")

            If MeasLocsDS.Tables(0).Rows.Count > 0 Then
                ' The test time goes in as an Access #date# literal, written month-first. Machine
                ' number is the only bound parameter.
                sqlSelect = "SELECT conv_ref_point_info.eu_db_site, conv_ref_point_info.eu_db_id, conv_ref_point_info.eu_type_code, conv_ref_point_info.belmemex_mloc_id, conv_ref_point_info.belmemex_as_sect_id, [Test Info].Temperature, [Test Info].Voltage, [Test Info].TestDateTime, [Test Info].Freq, [Test Info].[Tester ID], [Test Info].KeyVal, [Test Info].TestDateTime, TBL_DEMOD.SGL_SPEED_RPM, TBL_DEMOD.SGL_LOAD_VAR, TBL_DEMOD.SGL_MAX_LOAD_VAR, TBL_DEMOD.SGL_PER_FLA FROM ([" & mGlobal_sOrigDB & "].[Test Info] INNER JOIN conv_ref_point_info ON ([Test Info].MtrSection = conv_ref_point_info.wv_section) AND ([Test Info].[Test Type] = conv_ref_point_info.wv_test_type)) INNER JOIN [" & mGlobal_sOrigDB & "].TBL_DEMOD ON ([Test Info].KeyVal = TBL_DEMOD.TXT_KEY_VAL) AND ([Test Info].TestDateTime = TBL_DEMOD.DAT_DATE_TIME) AND ([Test Info].KeyVal = TBL_DEMOD.TXT_KEY_VAL) " &
                               "WHERE ((([Test Info].KeyVal)=?) AND (([Test Info].TestDateTime)=#" & CDate(MEventRow.Item("TestDateTime")).ToString("MM/dd/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "#))  AND ((conv_ref_point_info.belmemex_as_sect_id)=" & MEventRow.Item("belmemex_as_sect_id") & "" &
                               ") AND ((conv_ref_point_info.point_type)='1') ORDER BY conv_ref_point_info.ordering_seq"

                da = New OleDbDataAdapter(sqlSelect, AccessOleConnection)
                da.SelectCommand.Parameters.AddWithValue("@KeyVal", If(MachineNumber, ""))
                da.Fill(DynamicDS, "MeasEventData")

                ' The condition 0 = 1 returns no rows but loads the table schema. This gives empty
                ' tables with the right columns for NewRow and lets SqlCommandBuilder derive
                ' INSERT commands later.
                sqlSelect = "select * from meas_event where 0 = 1"
                saMevent = New SqlDataAdapter(sqlSelect, _sqlConnection)
                Dim dsMevent As New DataSet
                saMevent.Fill(dsMevent, "InsMeasEvent")

                sqlSelect = "select * from mevent_num_data where 0 = 1"
                saMeventData = New SqlDataAdapter(sqlSelect, _sqlConnection)
                Dim dsMeventData As New DataSet
                saMeventData.Fill(dsMeventData, "InsMeasEventData")

                sqlSelect = "select * from BelmeMex_sp_raw_data where 0 = 1"
                saSPData = New SqlDataAdapter(sqlSelect, _sqlConnection)
                Dim dsSPData As New DataSet
                saSPData.Fill(dsSPData, "InsSPRawData")

                ' Exactly five points are staged, and spCounter runs 0 to 4 over both result sets,
                ' so each needs at least five rows. Otherwise the index throws and the function
                ' returns False. effectiveBand is a column ordinal in the point-value query:
                ' columns 12 to 15 are SGL_SPEED_RPM, SGL_LOAD_VAR, SGL_MAX_LOAD_VAR and
                ' SGL_PER_FLA.
                spCounter = 0
                For effectiveBand = 12 To 16
                    orow = dsMevent.Tables(0).NewRow
                    orow.Item("Meas_Loc_Site") = MeasLocsDS.Tables(0).Rows(spCounter).Item("Meas_Loc_Site")
                    orow.Item("Meas_Loc_Id") = MeasLocsDS.Tables(0).Rows(spCounter).Item("Meas_Loc_Id")
                    orow.Item("gmt_event") = gmtEvent
                    orow.Item("ml_db_site") = MeasLocsDS.Tables(0).Rows(spCounter).Item("ml_db_site")
                    orow.Item("ml_db_id") = MeasLocsDS.Tables(0).Rows(spCounter).Item("ml_db_id")
                    orow.Item("ml_type_code") = MeasLocsDS.Tables(0).Rows(spCounter).Item("ml_type_code")
                    orow.Item("gmt_last_updated") = gmtNow
                    orow.Item("last_upd_db_site") = mGlobal_iSiteCode
                    orow.Item("last_upd_db_id") = mGlobal_iDbId
                    orow.Item("rstat_type_code") = 1
                    dsMevent.Tables(0).Rows.Add(orow)
                    spRow = dsMeventData.Tables(0).NewRow
                    spRow.Item("Meas_Loc_Site") = MeasLocsDS.Tables(0).Rows(spCounter).Item("Meas_Loc_Site")
                    spRow.Item("Meas_Loc_Id") = MeasLocsDS.Tables(0).Rows(spCounter).Item("Meas_Loc_Id")
                    spRow.Item("gmt_event") = gmtEvent
                    spRow.Item("eu_db_site") = DynamicDS.Tables(0).Rows(spCounter).Item("eu_db_site")
                    spRow.Item("eu_db_id") = DynamicDS.Tables(0).Rows(spCounter).Item("eu_db_id")
                    spRow.Item("eu_type_code") = DynamicDS.Tables(0).Rows(spCounter).Item("eu_type_code")
                    spRow.Item("lc_belmemex_tech_type_id") = 2
                    spRow.Item("lc_status") = 0
                    ' Only bands 12 to 15 have a source column, so the fifth point (band 16) is
                    ' always stored as 0.
                    If effectiveBand < 16 Then
                        spRow.Item("data_value") = DynamicDS.Tables(0).Rows(spCounter).Item(effectiveBand)
                    Else
                        spRow.Item("data_value") = 0
                    End If
                    spRow.Item("gmt_last_updated") = gmtNow
                    spRow.Item("last_upd_db_site") = mGlobal_iSiteCode
                    spRow.Item("last_upd_db_id") = mGlobal_iDbId
                    spRow.Item("rstat_type_code") = 1
                    spRow.Item("lc_belmemex_class_type_id") = 1
                    dsMeventData.Tables(0).Rows.Add(spRow)
                    spCounter = spCounter + 1
                Next

                ' The second location list holds the point_type '4' demod locations that receive
                ' the raw waveform rows. It has no ORDER BY, so its row order is whatever Access
                ' returns.
                sqlSelect = "SELECT conv_ref_mlocs.AssetId, conv_ref_mlocs.belmemex_mloc_id, conv_ref_mlocs.meas_loc_id, conv_ref_mlocs.ml_db_site, conv_ref_mlocs.ml_db_id, conv_ref_mlocs.ml_type_code, conv_ref_mlocs.meas_loc_site FROM conv_ref_mlocs INNER JOIN conv_ref_point_info ON (conv_ref_mlocs.section_id = conv_ref_point_info.belmemex_as_sect_id) AND (conv_ref_mlocs.belmemex_mloc_id = conv_ref_point_info.belmemex_mloc_id) " &
                "WHERE (((conv_ref_mlocs.section_id)=" & MEventRow.Item("belmemex_as_sect_id") & ") AND ((conv_ref_point_info.test_type_id)=15) " &
                "AND ((conv_ref_point_info.point_type)='4'))"

                ' A fresh DataSet replaces the point_type '1' list so the new rows land in
                ' Tables(0).
                MeasLocsDS = New DataSet
                da = New OleDbDataAdapter(sqlSelect, AccessOleConnection)
                da.Fill(MeasLocsDS, "MeasLocs")

                MEventDS = New DataSet
                sqlSelect = "SELECT TBL_DEMOD.OLE_RAW_DATA, TBL_DEMOD.SGL_SAMP_FREQ, TBL_DEMOD.LNG_NUM_SAMP FROM [" & mGlobal_sOrigDB & "].[Test Info] INNER JOIN [" & mGlobal_sOrigDB & "].TBL_DEMOD ON ([Test Info].TestDateTime = TBL_DEMOD.DAT_DATE_TIME) AND ([Test Info].KeyVal = TBL_DEMOD.TXT_KEY_VAL) " &
                         "WHERE ((([Test Info].KeyVal)=?) AND (([Test Info].TestDateTime)=#" & CDate(MEventRow.Item("TestDateTime")).ToString("MM/dd/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "#))"

                da = New OleDbDataAdapter(sqlSelect, AccessOleConnection)
                da.SelectCommand.Parameters.AddWithValue("@KeyVal", If(MachineNumber, ""))
                da.Fill(MEventDS, "DynData")

                ' arr starts with one slot and is passed to Raw2Base64Demod with the raw-data
                ' DataSet. Afterwards its bounds decide how many raw rows are staged.
                ReDim arr(0)
                NumSampBegin = Now()
                Raw2Base64Demod(MEventDS, arr, True, False)
                timeDiff = DateDiff(DateInterval.Second, CDate(NumSampBegin), Now())

                spCounter = 0

                ' Each entry of arr produces one more meas_event row and one BelmeMex_sp_raw_data
                ' row. spCounter indexes the point_type '4' location list, which therefore needs
                ' at least UBound(arr) + 1 rows.
                For dpIncrement = 0 To UBound(arr)

                    orow = dsMevent.Tables(0).NewRow
                    orow.Item("Meas_Loc_Site") = MeasLocsDS.Tables(0).Rows(spCounter).Item("Meas_Loc_Site")
                    orow.Item("Meas_Loc_Id") = MeasLocsDS.Tables(0).Rows(spCounter).Item("Meas_Loc_Id")
                    orow.Item("gmt_event") = gmtEvent
                    orow.Item("ml_db_site") = MeasLocsDS.Tables(0).Rows(spCounter).Item("ml_db_site")
                    orow.Item("ml_db_id") = MeasLocsDS.Tables(0).Rows(spCounter).Item("ml_db_id")
                    orow.Item("ml_type_code") = MeasLocsDS.Tables(0).Rows(spCounter).Item("ml_type_code")
                    orow.Item("gmt_last_updated") = gmtNow
                    orow.Item("last_upd_db_site") = mGlobal_iSiteCode
                    orow.Item("last_upd_db_id") = mGlobal_iDbId
                    orow.Item("rstat_type_code") = 1
                    dsMevent.Tables(0).Rows.Add(orow)

                    spRow = dsSPData.Tables(0).NewRow
                    spRow.Item("Meas_Loc_Site") = MeasLocsDS.Tables(0).Rows(spCounter).Item("Meas_Loc_Site")
                    spRow.Item("Meas_Loc_Id") = MeasLocsDS.Tables(0).Rows(spCounter).Item("Meas_Loc_Id")
                    spRow.Item("gmt_event") = gmtEvent
                    ' ordering_seq is 1-based, so the first entry of arr is stored with sequence
                    ' 1.
                    spRow.Item("ordering_seq") = dpIncrement + 1
                    spRow.Item("eu_db_site") = "000003F0066FD34F"
                    spRow.Item("eu_db_id") = 0
                    spRow.Item("eu_type_code") = 3
                    spRow.Item("off_units") = 0
                    ' max_units is the sample count divided by the sample frequency, taken from
                    ' the first raw-data row for every entry. For example, 8192 samples at 2048
                    ' gives 4.
                    spRow.Item("max_units") = CDbl(MEventDS.Tables(0).Rows(0).Item("LNG_NUM_SAMP") / MEventDS.Tables(0).Rows(0).Item("SGL_SAMP_FREQ"))
                    spRow.Item("number_of_samples") = MEventDS.Tables(0).Rows(0).Item("LNG_NUM_SAMP")
                    spRow.Item("x_eu_db_site") = "0000000000000000"
                    spRow.Item("x_eu_db_id") = 0
                    spRow.Item("x_eu_type_code") = 30
                    ' Each entry of arr is moved through byteArray, which is not declared in this
                    ' method, before being stored as raw_data.
                    byteArray = arr(dpIncrement)
                    spRow.Item("raw_data") = byteArray
                    spRow.Item("gmt_last_updated") = gmtNow
                    spRow.Item("last_upd_db_site") = mGlobal_iSiteCode
                    spRow.Item("last_upd_db_id") = mGlobal_iDbId
                    spRow.Item("rstat_type_code") = 1
                    dsSPData.Tables(0).Rows.Add(spRow)

                    spCounter = spCounter + 1
                Next

                ' From here on MeasLocsDS is an empty DataSet, and that empty set is what
                ' InsertDemodBand receives below.
                MeasLocsDS = New DataSet

                ' The builders generate INSERT commands from the select * schemas loaded earlier.
                ' Only added rows exist in the three tables, so Update issues inserts only.
                Dim scbevent As New SqlCommandBuilder(saMevent)
                Dim scbsprd As New SqlCommandBuilder(saSPData)
                Dim scbmevtdata As New SqlCommandBuilder(saMeventData)

                ' The event rows are written before the raw and numeric rows that repeat their
                ' location and gmt_event values. All three run in one transaction, so a failure
                ' in a later Update leaves none of the earlier rows stored.
                UpdateInOneTransaction(scbevent, dsMevent, "InsMeasEvent", scbsprd, dsSPData, "InsSPRawData", scbmevtdata, dsMeventData, "InsMeasEventData")

                ' The staged rows are no longer needed once the transaction has run. These objects
                ' hold no state used by the calls that follow.
                dsMevent.Dispose()
                saMevent.Dispose()
                dsSPData.Dispose()
                saSPData.Dispose()
                dsMeventData.Dispose()
                saMeventData.Dispose()
                scbevent.Dispose()
                scbsprd.Dispose()
                scbmevtdata.Dispose()

                pPointType = True
                ' The test-event record is written after the measurement rows, with point type
                ' True and test type 15.
                InsertBelmemexTestEvent(AccessOleConnection, mGlobal_iSiteCode, AssetUUId, MachineNumber, ifilenum, MEventRow.Item("TestDateTime"), pPointType, MEventRow.Item("belmemex_as_sect_id"), 15, 0, 0) '15 = demod

                ' mGlobal_bDemodBandsInserted is shared state. Bands are inserted by the first
                ' demod test that reaches this point, and later calls skip it until the flag is
                ' cleared elsewhere.
                If mGlobal_bDemodBandsInserted = False Then
                    InsertDemodBand(_sqlConnection, AccessOleConnection, MeasLocsDS, MachineNumber, ifilenum, gmtEvent)
                    mGlobal_bDemodBandsInserted = True
                End If

                'call function InsertDemodPeak to insert spectral demod peak data
                InsertDemodPeak(AccessOleConnection, mGlobal_iSiteCode, AssetUUId, MachineNumber, ifilenum, MEventRow.Item("TestDateTime"))
            End If

            ' The final message pump lets the progress form catch up even when no locations were
            ' found and nothing was written.
            Application.DoEvents()

            InsertDemodTest = True

        Catch ex As Exception
            ' Any failure in reading, staging or the called inserts ends here. The report names
            ' the machine number so the affected machine can be found in the log.
            InsertDemodTest = False
            PrintLine(ifilenum, Now & vbCrLf & "Error Occurred In Function InsertDemodTest: " & Err.Description & vbCrLf & "Number: " & Err.Number & vbCrLf & "Source: " & Err.Source & vbCrLf & "Machine #: " & MachineNumber & vbCrLf)
        End Try
    End Function

End Class
