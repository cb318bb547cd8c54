' Converts a machine tree from an Access source into SQL Server segment tables, and sends each
' machine's test rows to an insert routine chosen by test type. getChild walks the source
' Treefolder table recursively from a parent folder number. For each parent it orders the sibling
' folders with SetOrder, writes Segment, segment_on_site and Segment_Child rows, and calls
' getMotors for each folder. getSegmentUUIDFromGlobalDataTable keeps a shared map from segment id
' to UUID, so a UUID minted once is reused wherever that id is linked again.
' InsertLooseMotorFolder adds a folder under segment 0 with a randomly drawn unused id and passes
' it to getLooseMotors, while InsertMeasEvent reads one machine's tests and routes each row by
' test_type_id. Errors are written to the open log file ifilenum and reported as a False result
' rather than raised.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports pjtConvert.mGlobal
Imports System.Environment

Partial Public Class clsconvert

    ''' <summary>
    ''' Reads every test recorded against MachineNumber whose test type and section map through
    ''' conv_ref_Sections to AssetType, and hands each row to the routine for its test_type_id. The
    ''' caller's MeasLocSite and AssetOrgSite are not forwarded: every routine receives
    ''' mGlobal_iSiteCode in both site positions. Returns True once all rows are processed. On an
    ''' error it returns False, and it logs the error unless it is the ignored case handled in the
    ''' catch.
    ''' </summary>
    Public Function InsertMeasEvent(ByRef AccessOleConnection As OleDbConnection, ByRef MeasLocSite As String, ByVal MeasLocId As Integer, ByRef AssetOrgSite As String, ByRef AssetUUId As String, ByRef MachineNumber As String, ByRef AssetType As Short, ByVal ifilenum As Short) As Boolean
        Dim sSql As String = ""
        Dim rs2 As New DataSet
        Dim oTestType As Integer
        Try

            ' Updates the progress label and pumps the message loop so the form repaints during a
            ' long conversion.
            _progressFormInstance.lblProgress.Text = "Inserting Measurement Events"
            Application.DoEvents()

            ' The TestDateTime string column exists before Fill, so Fill adds the query's columns
            ' beside it and each row can carry a reformatted copy of its timestamp.
            rs2 = New DataSet
            rs2.Tables.Add("MeasEvent")
            rs2.Tables("MeasEvent").Columns.Add("TestDateTime", GetType(System.String))

            'find all tests associated to machine
            sSql = "SELECT [Test Info].TestDateTime as m_TestDateTime, " & _
                    "conv_ref_Sections.belmemex_as_sect_id, " & _
                    "conv_ref_Sections.test_type_id " & _
                    "FROM [" & mGlobal_sOrigDB & "].[Test Info] " & _
                    "INNER JOIN conv_ref_Sections ON ([Test Info].[Test Type] = conv_ref_Sections.wv_test_type) " & _
                    "AND ([Test Info].MtrSection = conv_ref_Sections.wv_section) " & _
                    "WHERE ((([Test Info].KeyVal)= '" & Replace(MachineNumber, "'", "''") & "') " & _
                    "AND ((conv_ref_Sections.belmemex_as_type_id)=" & AssetType & ")) " & _
                    "ORDER BY conv_ref_Sections.test_type_id"

            ' The inner join matches both test type and meter section, so a test whose pair has no
            ' conv_ref_Sections row is not returned. Sorting by test_type_id makes all tests of
            ' one type insert together. Quotes in the machine number are doubled for the string
            ' literal, and AssetType is concatenated as a number.
            Dim da As OleDbDataAdapter = New OleDbDataAdapter(sSql, AccessOleConnection)

            da.Fill(rs2, "MeasEvent")

            For Each r As DataRow In rs2.Tables("MeasEvent").Rows
                ' Each row gets its source timestamp as yyyy-MM-dd HH:mm:ss text, which reaches
                ' the per-type routines through the row x.
                r("TestDateTime") = FormatDateForReturnFromQuery(r("m_TestDateTime"), "yyyy-MM-dd HH:mm:ss")
            Next


            ' An empty result still counts as success: the loop is skipped and the function
            ' returns True.
            If rs2.Tables(0).Rows.Count > 0 Then

                For Each x As DataRow In rs2.Tables(0).Rows
                    Try
                        ' test_type_id picks the routine, and rows with 10 or any value outside 1
                        ' to 15 match no case and are passed over without a log entry.
                        oTestType = x("test_type_id")

                        Select Case oTestType
                            Case 1
                                InsertB2BTest(AccessOleConnection, mGlobal_iSiteCode, MeasLocId, mGlobal_iSiteCode, AssetUUId, MachineNumber, AssetType, ifilenum, x)
                            Case 2
                                InsertPITest(AccessOleConnection, mGlobal_iSiteCode, MeasLocId, mGlobal_iSiteCode, AssetUUId, MachineNumber, AssetType, ifilenum, x)
                            Case 3
                                InsertDATest(AccessOleConnection, mGlobal_iSiteCode, MeasLocId, mGlobal_iSiteCode, AssetUUId, MachineNumber, AssetType, ifilenum, x)
                            Case 4
                                InsertRICTest(AccessOleConnection, mGlobal_iSiteCode, MeasLocId, mGlobal_iSiteCode, AssetUUId, MachineNumber, AssetType, ifilenum, x)
                            Case 5
                                InsertACStandardTest(AccessOleConnection, mGlobal_iSiteCode, MeasLocId, mGlobal_iSiteCode, AssetUUId, MachineNumber, AssetType, ifilenum, x)
                            Case 6
                                InsertSyncTest(AccessOleConnection, mGlobal_iSiteCode, MeasLocId, mGlobal_iSiteCode, AssetUUId, MachineNumber, AssetType, ifilenum, x)
                            Case 7
                                InsertDCStandardTest(AccessOleConnection, mGlobal_iSiteCode, MeasLocId, mGlobal_iSiteCode, AssetUUId, MachineNumber, AssetType, ifilenum, x)
                            Case 8 'RBA
                                InsertResBankTest(AccessOleConnection, mGlobal_iSiteCode, MeasLocId, mGlobal_iSiteCode, AssetUUId, MachineNumber, AssetType, ifilenum, x)
                            Case 9  'Step V
                                InsertStepVTest(AccessOleConnection, mGlobal_iSiteCode, MeasLocId, mGlobal_iSiteCode, AssetUUId, MachineNumber, AssetType, ifilenum, x)
                            Case 11 'Eccentricity
                                InsertEccentricityTest(AccessOleConnection, mGlobal_iSiteCode, MeasLocId, mGlobal_iSiteCode, AssetUUId, MachineNumber, AssetType, ifilenum, x)
                            Case 12 'Startup
                                InsertStartupTest(AccessOleConnection, mGlobal_iSiteCode, MeasLocId, mGlobal_iSiteCode, AssetUUId, MachineNumber, AssetType, ifilenum, x)
                            Case 13 'Power
                                If Not AssetType = 4 Then 'For Motors tests are not getting migrated - For Generators we are holding off on Power Test for Now.
                                    InsertPowerTest(AccessOleConnection, mGlobal_iSiteCode, MeasLocId, mGlobal_iSiteCode, AssetUUId, MachineNumber, AssetType, ifilenum, x)
                                End If
                            Case 14 'Low Resistance
                                InsertHiLowResTest(AccessOleConnection, mGlobal_iSiteCode, MeasLocId, mGlobal_iSiteCode, AssetUUId, MachineNumber, AssetType, ifilenum, x)
                            Case 15 'Demod
                                If Not AssetType = 4 Then 'For Motors tests are not getting migrated - For Generators we are holding off on Demod Test for Now.
                                    ' InsertDemodTest is the only routine given the measurement
                                    ' location id converted to a string.
                                    InsertDemodTest(AccessOleConnection, mGlobal_iSiteCode, CStr(MeasLocId), mGlobal_iSiteCode, AssetUUId, MachineNumber, AssetType, ifilenum, x)
                                End If
                        End Select

                    Catch ex As Exception


                        ' A failure on one row is rethrown to the outer catch, which ends the loop
                        ' for the remaining rows. The exception is error number -2147217900 on a
                        ' type 3 row: it is ignored, and the next row proceeds.
                        If Err.Number = -2147217900 And oTestType = 3 Then
                        Else
                            Throw ex
                        End If


                    End Try
                Next
                Application.DoEvents()
            End If

            InsertMeasEvent = True
            ' mGlobal_bDemodBandsInserted is cleared only after success, so after a failure it
            ' keeps whatever value the routines left in it.
            mGlobal_bDemodBandsInserted = False
        Catch ex As System.Exception
            ' The same error number and type 3 reaching this point returns the default False with
            ' no log entry. Any other failure is logged together with the SQL text that was built.
            If Err.Number = -2147217900 And oTestType = 3 Then
            Else
                InsertMeasEvent = False
                PrintLine(ifilenum, Now & vbCrLf & "Error Occurred In Function InsertMeasEvent: " & Err.Description & vbCrLf & "Number: " & Err.Number & vbCrLf & "Source: " & Err.Source & vbCrLf & "Machine #: " & MachineNumber & vbCrLf & "strGetMeasEvents: " & sSql + vbCrLf)
            End If

        End Try

    End Function

    ''' <summary>
    ''' Writes every Treefolder row whose foldParent equals segment_parent_id as a segment under
    ''' that parent, in SetOrder's sibling order, then recurses into each one. The recursive call
    ''' passes segment_parent_id and sFolder into the oParent and oParentName slots, so those values
    ''' shift one level down with each call. A segment_parent_id that does not parse as a number
    ''' makes CDbl throw, and the function then logs the error and returns False.
    ''' </summary>
    Public Function getChild(ByRef segment_parent_id As String, ByRef sFolder As String, ByRef oParent As String, ByRef oParentName As String, ByRef AccessOleConnection As OleDbConnection, ByVal ifilenum As Short) As Boolean
        Dim sInsertTreefolder As String = ""
        Dim sInsertRelation As String = ""
        Dim sTime As String = ""
        Dim sInsertSET As String = ""
        Dim counter As Short
        Dim strSQL As String

        Dim dsChild As New DataSet
        Dim da As OleDbDataAdapter


        Try


            _progressFormInstance.lblProgress.Text = "Inserting Segment Data"
            Application.DoEvents()

            ' The comparison is numeric, so "0" and "0.0" both take the loose-machine branch
            ' instead of reading Treefolder.
            If Not CDbl(segment_parent_id) = 0.0 Then
                strSQL = "Select * from [" & mGlobal_sOrigDB & "].Treefolder where foldParent = " & segment_parent_id

                da = New OleDbDataAdapter(strSQL, AccessOleConnection)

                da.Fill(dsChild, "Child")

                ' SetOrder rebuilds the rows in FoldPrev/FoldNext linked-list order; when it
                ' cannot, it returns the rows as read.
                dsChild = SetOrder(dsChild, "Folder", ifilenum)

                Dim segment_id As String
                Dim segment_uuid As String
                Dim child_segment_uuid As String
                Dim segmentIsVirtual As Integer

                For Each item As DataRow In dsChild.Tables(0).Rows
                    ' counter is local to this call, so ordering_seq restarts at 1 for each
                    ' parent. For example, the third folder under a parent gets 3.
                    counter = counter + 1
                    ' One GMT timestamp per folder is shared by its segment, site and link rows.
                    sTime = GetNowGMT()

                    Dim safeFoldName As String = Trim(item("FoldName"))
                    Dim safeSegmentId As String = item("FoldNum")
                    segmentIsVirtual = 0
                    ' A folder keeps its WinVis number as its segment id, whose UUID its motors and
                    ' sub-folders are then written under; a top-level folder (parent 1, the WinVis
                    ' root) goes under the site's virtual segment, which stands for that root.

                    segment_uuid = getSegmentUUIDFromGlobalDataTable(safeSegmentId)

                    ' user_tag_ident and name both carry the trimmed folder name with quotes
                    ' doubled. is_virtual is written as 0 for every folder inserted here.
                    sInsertTreefolder = "Insert into Segment (Segment_site, Segment_id, sg_db_site, sg_db_id, sg_type_code, segment_group_yn, user_tag_ident, name, gmt_last_updated, last_upd_db_site, last_upd_db_id,rstat_type_code, segment_uuid, is_virtual) values ('" & mGlobal_iSiteCode & "', " & safeSegmentId & ", '000003F0066FD34F', 0, 1, 'N','" & Replace(safeFoldName, "'", "''") & "', '" & Replace(safeFoldName, "'", "''") & "','" & sTime & "', '" & mGlobal_iSiteCode & "', " & mGlobal_iDbId & ", 1,'" & segment_uuid & "','" & segmentIsVirtual & "')"

                    'insert into segment_on_site
                    sInsertSET = "Insert into segment_on_site(site_code, segment_uuid, gmt_last_updated, last_upd_db_site, last_upd_db_id, rstat_type_code) values ('" & mGlobal_iSiteCode & "','" & segment_uuid & "', '" & sTime & "', '" & mGlobal_iSiteCode & "', " & mGlobal_iDbId & ", 1)"


                    ' child_segment_uuid holds the parent's UUID and fills the segment_uuid
                    ' column, while the folder's own UUID fills child_segment_uuid. The shared map
                    ' returns the value given when the parent was written, or mints and records
                    ' one if the parent id is new to it.
                    child_segment_uuid = getSegmentUUIDFromGlobalDataTable(segment_parent_id)
                    sInsertRelation = "Insert into Segment_Child (Segment_site, Segment_id, child_sg_site, child_sg_id, ordering_seq, gmt_last_updated, last_upd_db_site, last_upd_db_id, rstat_type_code, segment_uuid, child_segment_uuid) values ('" & mGlobal_iSiteCode & "', " & segment_parent_id & ", '" & mGlobal_iSiteCode & "', " & safeSegmentId & "," & counter & ",'" & sTime & "', '000003F0066FD34F', 0 , 1,'" & child_segment_uuid & "','" & segment_uuid & "')"
                    clsUtil.ExecuteNonQuery(_sqlConnection, sInsertTreefolder, "")
                    System.Windows.Forms.Application.DoEvents()

                    clsUtil.ExecuteNonQuery(_sqlConnection, sInsertSET, "")
                    System.Windows.Forms.Application.DoEvents()


                    If Not sInsertRelation = "" Then
                        clsUtil.ExecuteNonQuery(_sqlConnection, sInsertRelation, "")
                    End If

                    getMotors(safeSegmentId, safeFoldName, oParent, oParentName, AccessOleConnection, ifilenum)

                    ' Recursion is depth first: the folder row, then its machines, then its
                    ' subfolders. Failures deeper down are logged there and do not stop the siblings.
                    getChild(safeSegmentId, safeFoldName, segment_parent_id, sFolder, AccessOleConnection, ifilenum)

                Next


            Else
                ' With parent 0, loose machines are written under segment "0" labelled "Virtual
                ' Segment", and oParent and oParentName are passed through unchanged.
                getLooseMotors("0", "Virtual Segment", oParent, oParentName, AccessOleConnection, ifilenum)
            End If

            ' An exception raised at this level, such as a failed insert, skips the remaining
            ' siblings of this call. A nested call's False result is not checked.
            getChild = True
        Catch ex As Exception

            getChild = False
            PrintLine(ifilenum, Now & vbCrLf & "Error Occurred In Function getChild: " & Err.Description & vbCrLf & "Number: " & Err.Number & vbCrLf & "Source: " & Err.Source & vbCrLf)

        End Try
    End Function

    ''' <summary>
    ''' Returns the UUID recorded for segment_id in _segmentUUIDReferceDT, or mints a new GUID,
    ''' records it and returns it, so later calls with the same id get the same value. For example,
    ''' the first call with "1" adds a row, and every later call with "1" returns that row's UUID.
    ''' </summary>
    Public Function getSegmentUUIDFromGlobalDataTable(segment_id As String) As String

        Dim rows As DataRow() = _segmentUUIDReferceDT.Select("segment_id='" & segment_id & "'")

        Dim result As String
        If rows.Length > 0 Then
            result = rows(0)("segment_uuid").ToString()
        Else
            result = Guid.NewGuid.ToString()
            Dim row As DataRow = _segmentUUIDReferceDT.NewRow()
            row("segment_id") = segment_id
            row("segment_uuid") = result
            _segmentUUIDReferceDT.Rows.Add(row)
        End If
        getSegmentUUIDFromGlobalDataTable = result
    End Function

    ''' <summary>
    ''' Creates one folder segment named "Folder" under segment 0 and hands its id to
    ''' getLooseMotors. The Segment_Child row uses Segment_id 0, but its segment_uuid is the one
    ''' recorded for id "1". Any failure, including running out of id draws, is logged and returns
    ''' False.
    ''' </summary>
    Public Function InsertLooseMotorFolder(ByRef oParent As String, ByRef oParentName As String, ByRef AccessOleConnection As OleDbConnection, ByVal ifilenum As Short) As Boolean
        Dim row() As DataRow
        Dim x As Short
        Dim sSql As String
        Dim sTime As String

        Dim newSegementSql As String
        Dim newSegmentChildSql As String


        Dim segmentDataSet As New DataSet
        Dim segmentChildDataSet As New DataSet


        Try
            Dim strSegmentEntityCode As String = "Folder"
            ' Rnd yields a value in [0, 1), so the candidate id falls between 1 and 2000000000.
            Dim loose_motor_segment_id As String = Int(2000000000.0! * Rnd() + 1)

            ' check if we already have this loose_motor_segment_id

            sSql = "Select * from segment where segment_site = '" & mGlobal_iSiteCode & "' and segment_id = " & loose_motor_segment_id
            segmentDataSet.Tables.Clear()

            Dim da1 As SqlDataAdapter
            da1 = New SqlDataAdapter(sSql, _sqlConnection)
            da1.Fill(segmentDataSet, "segment")


            ' Select("") returns every row that was filled, so any row at all means the id is
            ' already used at this site.
            row = segmentDataSet.Tables(0).Select("")

            Dim attemptCounter As Integer = 0
            ' Redraws while the candidate id already exists for this site. The function gives up
            ' by throwing once 11 replacement ids have been drawn, and the catch logs it and
            ' returns False.
            While row.Length > 0

                loose_motor_segment_id = Int(2000000000.0! * Rnd() + 1)

                sSql = "Select * from segment where segment_site = '" & mGlobal_iSiteCode & "' and segment_id = " & loose_motor_segment_id
                segmentDataSet.Tables.Clear()
                Dim da2 As SqlDataAdapter
                da2 = New SqlDataAdapter(sSql, _sqlConnection)

                da2.Fill(segmentDataSet, "segment")

                row = segmentDataSet.Tables(0).Select("")
                attemptCounter = attemptCounter + 1
                If attemptCounter > 10 Then
                    Throw New Exception()
                End If
            End While

            ' One timestamp is shared by the segment, site and link rows written below.
            sTime = GetNowGMT()

            ' The shared value list puts "Folder" in both user_tag_ident and name, alongside the
            ' site code and database id.
            Dim partOfInsertToSegmentSql As String = "'" & mGlobal_iSiteCode & "', " & loose_motor_segment_id & ", '000003F0066FD34F', 0, 1, 'N','" & Trim(strSegmentEntityCode) & "', '" & Trim(strSegmentEntityCode) & "','" & sTime & "', '" & mGlobal_iSiteCode & "', " & mGlobal_iDbId & ", 1"

            newSegementSql = "Insert into Segment (Segment_site, Segment_id, sg_db_site, sg_db_id, sg_type_code, segment_group_yn, user_tag_ident, name, gmt_last_updated, last_upd_db_site, last_upd_db_id, rstat_type_code, segment_uuid) values (" & partOfInsertToSegmentSql & ",'" & getSegmentUUIDFromGlobalDataTable(loose_motor_segment_id) & "')"


            'Create Segment_Child


            sSql = "Select * from Segment_Child where segment_site = '" & mGlobal_iSiteCode & "' and segment_id = '0'"
            segmentChildDataSet.Tables.Clear()

            Dim da As SqlDataAdapter
            da = New SqlDataAdapter(sSql, _sqlConnection)
            da.Fill(segmentChildDataSet, "segment_child")

            Dim segmentChildRows() As DataRow
            segmentChildRows = segmentChildDataSet.Tables(0).Select("")

            ' The new folder goes after segment 0's existing children. For example, three existing
            ' children give ordering_seq 4.
            Dim iOrder = segmentChildRows.Length + 1

            Dim partOfNewSegementChildSql As String = "'" & mGlobal_iSiteCode & "', " & "0" & ", '" & mGlobal_iSiteCode & "', " & loose_motor_segment_id & "," & iOrder & _
                   ", '" & sTime & "', '000003F0066FD34F', 0, 1"

            newSegmentChildSql = "Insert into Segment_Child (Segment_site, Segment_id, child_sg_site, child_sg_id, ordering_seq, gmt_last_updated, last_upd_db_site, last_upd_db_id, rstat_type_code, segment_uuid, child_segment_uuid) values (" & partOfNewSegementChildSql & ",'" & getSegmentUUIDFromGlobalDataTable("1") & "','" & getSegmentUUIDFromGlobalDataTable(loose_motor_segment_id) & "')" + vbCrLf


            ' The segment row is written from the built string, and the segment_on_site row goes
            ' through RunSqlCommand with parameters. Both use the UUID recorded for the new id, so
            ' they match the link row.
            clsUtil.ExecuteNonQuery(_sqlConnection, newSegementSql, "")
            RunSqlCommand("Insert into segment_on_site (site_code, segment_uuid, gmt_last_updated, last_upd_db_site, last_upd_db_id, rstat_type_code) values (@site, @segment_uuid, @time, @site, @db_id, 1)", New SqlClient.SqlParameter("@site", mGlobal_iSiteCode), New SqlClient.SqlParameter("@segment_uuid", getSegmentUUIDFromGlobalDataTable(loose_motor_segment_id)), New SqlClient.SqlParameter("@time", sTime), New SqlClient.SqlParameter("@db_id", mGlobal_iDbId))
            System.Windows.Forms.Application.DoEvents()

            If Not newSegmentChildSql = "" Then
                clsUtil.ExecuteNonQuery(_sqlConnection, newSegmentChildSql, "")
            End If

            ' getLooseMotors receives the new id, "Folder" as the name, and the caller's oParent
            ' and oParentName.
            getLooseMotors(loose_motor_segment_id, strSegmentEntityCode, oParent, oParentName, AccessOleConnection, ifilenum)

            InsertLooseMotorFolder = True
        Catch ex As Exception

            InsertLooseMotorFolder = False
            PrintLine(ifilenum, Now & vbCrLf & "Error Occurred In Function InsertLooseMotorFolder: " & Err.Description & vbCrLf & "Number: " & Err.Number & vbCrLf & "Source: " & Err.Source & vbCrLf)

        End Try
    End Function

    ''' <summary>
    ''' Returns a copy of dsChild's first table, reordered by following the sibling linked list. For
    ''' "Folder" it starts at the row whose FoldPrev is 0 and follows FoldNext to the row with that
    ''' FoldNum. Any other EntityType uses MotPrev, MotNext and KeyVal, compared as text. Rows the
    ''' chain never reaches are appended afterwards in read order. For example, A (prev 0, next 7),
    ''' B (num 7, next 0) and an unlinked C come back as A, B, C.
    ''' </summary>
    Public Function SetOrder(ByRef dsChild As DataSet, ByRef EntityType As String, ByVal ifilenum As Short) As DataSet
        Dim x As Short
        Dim dsTemp As New DataSet
        Dim NextItem As String

        Try

            ' An empty table, a missing head row or any error returns dsChild itself rather than a
            ' copy.
            If dsChild.Tables(0).Rows.Count = 0 Then
                SetOrder = dsChild
                Exit Function
            End If

            dsTemp.Tables.Add("Temp")
            ' The copy keeps the same column names and types in the same order, so rows can be
            ' copied column by column by index.
            For Each oCol As DataColumn In dsChild.Tables(0).Columns
                ' A wide-text column (ADO type 202) is a String column here; Mono has no ProgID lookup (GetTypeFromProgID throws).
                If oCol.DataType Is GetType(String) Then

                    dsTemp.Tables(0).Columns.Add(oCol.ColumnName, System.Type.GetType("System.String"))
                Else
                    dsTemp.Tables(0).Columns.Add(oCol.ColumnName, oCol.DataType)
                End If
            Next


            If EntityType = "Folder" Then
                Dim row() As DataRow
                row = dsChild.Tables(0).Select("FoldPrev = 0")
                If row.Length < 1 Then
                    SetOrder = dsChild
                    Exit Function
                End If
                ' If several rows have FoldPrev 0, only the first starts the chain; the rest join
                ' in the fill-in pass.
                Dim drChild As DataRow = dsChild.Tables(0).Select("FoldPrev = 0")(0)

                Dim drCopy = dsTemp.Tables(0).NewRow
                For x = 0 To dsChild.Tables(0).Columns.Count - 1
                    drCopy(x) = drChild(x)
                Next
                dsTemp.Tables(0).Rows.Add(drCopy)

                NextItem = drCopy("FoldNext")

                ' The walk ends when the current row's FoldNext is 0 or names a FoldNum missing
                ' from these rows.
                Do While Not drChild("foldnext") = 0
                    If dsChild.Tables(0).Select("FoldNum = " & NextItem).Length > 0 Then
                        drChild = dsChild.Tables(0).Select("FoldNum = " & NextItem)(0)
                    Else
                        drChild = Nothing
                    End If
                    If Not drChild Is Nothing Then
                        drCopy = dsTemp.Tables(0).NewRow
                        For x = 0 To dsChild.Tables(0).Columns.Count - 1
                            drCopy(x) = drChild(x)
                        Next
                        dsTemp.Tables(0).Rows.Add(drCopy)
                        NextItem = drCopy("FoldNext")
                    Else
                        Exit Do
                    End If
                Loop


                ' Rows missed by the chain are appended in read order, skipping any FoldNum
                ' already copied. For example, five rows with a chain of three get the other two
                ' appended.
                If dsTemp.Tables(0).Rows.Count < dsChild.Tables(0).Rows.Count Then

                    For Each drFld As DataRow In dsChild.Tables(0).Rows
                        If dsTemp.Tables(0).Select("FoldNum = '" & drFld.Item("FoldNum") & "'").Length < 1 Then
                            drCopy = dsTemp.Tables(0).NewRow
                            For x = 0 To dsChild.Tables(0).Columns.Count - 1
                                drCopy(x) = drFld(x)
                            Next
                            dsTemp.Tables(0).Rows.Add(drCopy)
                        End If
                    Next

                ElseIf dsTemp.Tables(0).Rows.Count > dsChild.Tables(0).Rows.Count Then
                End If
            Else
                ' Machine links are compared as the string '0', and rows are looked up by KeyVal.
                If dsChild.Tables(0).Select("MotPrev = '0'").Length < 1 Then
                    SetOrder = dsChild
                    Exit Function
                End If
                Dim drChild As DataRow = dsChild.Tables(0).Select("MotPrev = '0'")(0)

                Dim drCopy = dsTemp.Tables(0).NewRow
                For x = 0 To dsChild.Tables(0).Columns.Count - 1
                    drCopy(x) = drChild(x)
                Next
                dsTemp.Tables(0).Rows.Add(drCopy)

                NextItem = drCopy("MotNext")
                ' The walk ends when MotNext is "0" or names a KeyVal missing from these rows.
                Do While Not drChild("Motnext") = "0"
                    If dsChild.Tables(0).Select("KeyVal = '" & NextItem & "'").Length > 0 Then
                        drChild = dsChild.Tables(0).Select("KeyVal = '" & NextItem & "'")(0)
                    Else
                        drChild = Nothing
                    End If
                    If Not drChild Is Nothing Then
                        drCopy = dsTemp.Tables(0).NewRow
                        For x = 0 To dsChild.Tables(0).Columns.Count - 1
                            drCopy(x) = drChild(x)
                        Next
                        dsTemp.Tables(0).Rows.Add(drCopy)
                        NextItem = drCopy("MotNext")
                    Else
                        Exit Do
                    End If
                Loop


                ' Machines missed by the chain are appended in read order, skipping any KeyVal
                ' already copied.
                If dsTemp.Tables(0).Rows.Count < dsChild.Tables(0).Rows.Count Then
                    For Each drMotor As DataRow In dsChild.Tables(0).Rows
                        If dsTemp.Tables(0).Select("KeyVal = '" & drMotor.Item("KeyVal") & "'").Length < 1 Then
                            drCopy = dsTemp.Tables(0).NewRow
                            For x = 0 To dsChild.Tables(0).Columns.Count - 1
                                drCopy(x) = drMotor(x)
                            Next
                            dsTemp.Tables(0).Rows.Add(drCopy)
                        End If
                    Next
                ElseIf dsTemp.Tables(0).Rows.Count > dsChild.Tables(0).Rows.Count Then
                End If
            End If

            SetOrder = dsTemp

            Exit Function
        Catch ex As Exception
            ' The failure is logged, and the caller receives the original rows in their read
            ' order.
            PrintLine(ifilenum, Now & vbCrLf & "Error Occurred In Function SetOrder: " & Err.Description & vbCrLf & "Number: " & Err.Number & vbCrLf & "Source: " & Err.Source + vbCrLf)
            SetOrder = dsChild
        End Try
    End Function


End Class
