' Converts one resistor bank test from an Access source into SQL Server measurement rows. It first
' reads the measurement locations for the event's section (test type 8, point type '1'), then the
' test's point results from the original database, both ordered by ordering_seq. A single tech
' type id is chosen from the first result row. Each result either goes to InsertOverrange or
' becomes a meas_event row plus a mevent_num_data row. Both tables are written through
' UpdateInOneTransaction, and InsertBelmemexTestEvent then records the test event.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.DateAndTime
Imports System.Math
Imports System.Runtime.InteropServices
Imports pjtConvert.clsUtil
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.CallType
Imports System.Exception

Partial Public Class clsconvert


    ''' <summary>
    ''' Returns True on success, including when the section has no matching locations. It returns
    ''' False after any exception, which is logged to the already open file number ifilenum rather
    ''' than rethrown.
    ''' </summary>
    Public Function InsertResBankTest(ByRef AccessOleConnection As OleDbConnection, ByRef MeasLocSite As String, ByVal MeasLocId As Integer, _
                                          ByRef AssetOrgSite As String, ByRef AssetUUId As String, _
                                          ByRef MachineNumber As String, ByRef AssetType As Short, ByVal ifilenum As Short, ByRef MEventRow As DataRow) As Boolean
        Dim ourGMT As String = ""
        Dim EventGMT As String = ""
        Dim TestId As Short
        Dim TechId As Short
        Dim SQLString As String
        Dim DBTestType As String
        Dim Rsds5am1 As New DataSet
        Dim Rsds5am2 As New DataSet
        Dim Rsds5ap As New DataSet
        Dim AmOleDbDataAdapter As OleDbDataAdapter
        Dim InsMeasEventDataAdapter As SqlDataAdapter
        Dim InsMeasEventData As DataSet
        Dim InsMeasEventDataDataAdapter As SqlDataAdapter
        Dim InsMeasEventDataData As DataSet
        Dim iRowCnt As Integer
        Dim row As DataRow
        Dim CmdBuildr As SqlCommandBuilder
        Dim CmdBuildr2 As SqlCommandBuilder
        Try
            ' DoEvents lets the progress form repaint while this runs on the UI thread.
            _progressFormInstance.lblProgress.Text = "Inserting Resistor Bank Test"
            System.Windows.Forms.Application.DoEvents()

            ' ourGMT stamps gmt_last_updated on every new row. EventGMT is the test time converted
            ' to GMT and then reformatted with FormatDate code 8, and it keys every row of this
            ' event.
            ourGMT = clsUtil.GetNowGMT
            EventGMT = clsUtil.ConvertToGMT(CDate(MEventRow("TestDateTime")), Nothing)
            EventGMT = clsUtil.FormatDate(CDate(EventGMT), 8)

            ' Rows come back in ordering_seq order, and that order is what lets the loop below
            ' pair the nth result with the nth location by index.
            SQLString = "SELECT conv_ref_mlocs.AssetId, conv_ref_mlocs.belmemex_mloc_id, conv_ref_mlocs.meas_loc_id, " & _
                                            "conv_ref_mlocs.ml_db_site, conv_ref_mlocs.ml_db_id, conv_ref_mlocs.ml_type_code, " & _
                                            "conv_ref_mlocs.meas_loc_site, conv_ref_point_info.point_type " & _
                                            "FROM conv_ref_mlocs INNER JOIN conv_ref_point_info " & _
                                            "ON (conv_ref_mlocs.section_id = conv_ref_point_info.belmemex_as_sect_id) AND " & _
                                            "(conv_ref_mlocs.belmemex_mloc_id = conv_ref_point_info.belmemex_mloc_id) " & _
                                            "Where (((conv_ref_point_info.test_type_id) = 8) And ((conv_ref_point_info.point_type) = '1')) AND " & _
                                            "conv_ref_point_info.belmemex_as_sect_id = ?" & _
                                            " ORDER BY conv_ref_point_info.ordering_seq"
            AmOleDbDataAdapter = New OleDbDataAdapter(SQLString, AccessOleConnection)
            ' OleDb binds ? placeholders by position, so the order of parameter Add calls matters
            ' and the "@SectId" name is not used for matching.
            AmOleDbDataAdapter.SelectCommand.Parameters.AddWithValue("@SectId", MEventRow("belmemex_as_sect_id"))
            AmOleDbDataAdapter.Fill(Rsds5am1, "MeasLocs")

            ' When the section has no matching locations, nothing is inserted, no test event is
            ' recorded, and the function still returns True.
            If Rsds5am1.Tables.Item(0).Rows.Count > 0 Then
                ' The source tables are reached through the database named in mGlobal_sOrigDB.
                ' Point and Result must stay the first two columns, because the loop reads them as
                ' row(0) and row(1).
                SQLString = "SELECT [Test Data].Point, [Test Data].Result, [Test Info].[Tester Id],[Test Info].Voltage," & _
                            "conv_ref_point_info.belmemex_mloc_id, conv_ref_point_info.belmemex_as_sect_id, " & _
                            "conv_ref_point_info.eu_db_site, conv_ref_point_info.eu_db_id, " & _
                            "conv_ref_point_info.eu_type_code" & _
                            " FROM ([" & mGlobal_sOrigDB & "].[Test Info] INNER JOIN [" & mGlobal_sOrigDB & "].[Test Data] ON " & _
                                        "([Test Info].TestDateTime = [Test Data].TestDateTime) AND " & _
                                        "([Test Info].KeyVal = [Test Data].KeyVal)) INNER JOIN conv_ref_point_info ON " & _
                                        "([Test Data].Point = conv_ref_point_info.point_name) AND " & _
                                        "([Test Info].[Test Type] = conv_ref_point_info.wv_test_type) AND " & _
                                        "([Test Info].MtrSection = conv_ref_point_info.wv_section) " & _
                                   " Where ((([Test Data].KeyVal)=?" & _
                                   ") AND (([Test Data].TestDateTime)=?" & _
                                   ")) " & _
                            " ORDER BY conv_ref_point_info.ordering_seq"
                AmOleDbDataAdapter = New OleDbDataAdapter(SQLString, AccessOleConnection)
                ' A Nothing machine number is bound as an empty string.
                AmOleDbDataAdapter.SelectCommand.Parameters.AddWithValue("@KeyVal", If(MachineNumber, String.Empty))
                ' Binding as OleDbType.Date makes the TestDateTime comparison a date comparison,
                ' not a text comparison.
                AmOleDbDataAdapter.SelectCommand.Parameters.Add("@TestDateTime", OleDbType.Date).Value = CDate(MEventRow("TestDateTime"))
                AmOleDbDataAdapter.Fill(Rsds5am2, "MeasEventData")

                ' The "0 = 1" filter returns no rows but fills the meas_event schema. This gives
                ' an empty table for NewRow and lets SqlCommandBuilder generate the INSERT command
                ' later.
                SQLString = "select * from meas_event where 0 = 1"
                InsMeasEventDataAdapter = New SqlDataAdapter(SQLString, _sqlConnection)
                InsMeasEventData = New DataSet
                InsMeasEventDataAdapter.Fill(InsMeasEventData, "InsMeasEvent")


                ' This does the same as above for mevent_num_data, giving the empty table used for
                ' the value rows.
                SQLString = "select * from mevent_num_data where 0 = 1"
                InsMeasEventDataDataAdapter = New SqlDataAdapter(SQLString, _sqlConnection)
                InsMeasEventDataData = New DataSet
                InsMeasEventDataDataAdapter.Fill(InsMeasEventDataData, "InsMeasEventData")

                ' TechId is decided once from the first result row only and then applies to every
                ' row. With Option Strict Off, these Object comparisons are late bound. If the
                ' result query returned no rows, Rows(0) throws and the Catch returns False.
                If Rsds5am2.Tables.Item(0).Rows(0).Item("point") = "B" Or Rsds5am2.Tables.Item(0).Rows(0).Item("point") = "A" Then
                    ' For points A and B, specific result codes choose the id. For example, point
                    ' "B" with result -30 fails the first three tests and reaches the last branch,
                    ' giving TechId 3. A result matching none of the branches leaves TechId at its
                    ' default of 0.
                    If Rsds5am2.Tables.Item(0).Rows(0).Item("Result") = -9998 Then
                        TechId = 1
                    ElseIf Rsds5am2.Tables.Item(0).Rows(0).Item("point") = "A" And Rsds5am2.Tables.Item(0).Rows(0).Item("Result") = -999998 Then
                        TechId = 1
                    ElseIf Rsds5am2.Tables.Item(0).Rows(0).Item("Result") = -9300 Or Rsds5am2.Tables.Item(0).Rows(0).Item("Result") = -9953 Then
                        TechId = 4
                    ElseIf (Rsds5am2.Tables.Item(0).Rows(0).Item("point") = "B" And (Rsds5am2.Tables.Item(0).Rows(0).Item("Result") = -300 Or _
                             Rsds5am2.Tables.Item(0).Rows(0).Item("Result") = -3 Or _
                             Rsds5am2.Tables.Item(0).Rows(0).Item("Result") = -30 Or _
                             Rsds5am2.Tables.Item(0).Rows(0).Item("Result") = -9999)) Or _
                             (Rsds5am2.Tables.Item(0).Rows(0).Item("point") = "A" And _
                             Rsds5am2.Tables.Item(0).Rows(0).Item("Result") = -999999) Then
                        TechId = 3
                    End If
                Else
                    ' When the first point is neither A nor B, the tester id and voltage decide
                    ' the id. With no tester id, voltage of at least 3500 gives 4 on or after the
                    ' cutoff date literal and 3 before it. Lower voltage leaves TechId at 0.
                    If IsDBNull(Rsds5am2.Tables.Item(0).Rows(0).Item("Tester ID")) Then
                        '                If no tester defined
                        If Rsds5am2.Tables.Item(0).Rows(0).Item("Voltage") >= 3500 Then
                            If CDate(MEventRow("TestDateTime")) >= #12/1/2001# Then
                                TechId = 4
                            Else
                                TechId = 3
                            End If
                        End If
                    ElseIf Rsds5am2.Tables.Item(0).Rows(0).Item("Tester ID") Like "*HV" Then
                        If CDate(MEventRow("TestDateTime")) >= #12/1/2001# Then
                            TechId = 4
                        Else
                            TechId = 3
                        End If
                    Else
                        TechId = 1
                    End If
                End If


                ' iRowCnt indexes the location row paired with the current result row. If there
                ' are more results than locations, Rows(iRowCnt) throws and nothing from this
                ' event reaches UpdateInOneTransaction.
                iRowCnt = 0
                For Each row In Rsds5am2.Tables.Item(0).Rows
                    If row(1) = -9999.9 And (row(0) = "G" Or row(0) = "H" Or row(0) = "I") Then
                        InsertOverrange(row, Rsds5ap, Rsds5am1.Tables.Item(0).Rows(iRowCnt), InsMeasEventData, InsMeasEventDataData, _
                              TechId, TestId, AccessOleConnection, (EventGMT), (ourGMT), AssetOrgSite, AssetUUId, "", MachineNumber, ifilenum)
                    ElseIf row(1) = -9999.9 And (row(0) = "G" Or row(0) = "H" Or row(0) = "I") Then
                        InsertOverrange(row, Rsds5ap, Rsds5am1.Tables.Item(0).Rows(iRowCnt), InsMeasEventData, InsMeasEventDataData, _
                              TechId, TestId, AccessOleConnection, (EventGMT), (ourGMT), AssetOrgSite, AssetUUId, "Std", MachineNumber, ifilenum)
                    ElseIf row(1) < 0 Or (row(0) = "D" And row(1) = 9999999) Or (row(0) = "RI" And row(1) = 100) Then
                        InsertOverrange(row, Rsds5ap, Rsds5am1.Tables.Item(0).Rows(iRowCnt), InsMeasEventData, InsMeasEventDataData, _
                              TechId, TestId, AccessOleConnection, (EventGMT), (ourGMT), AssetOrgSite, AssetUUId, "Std", MachineNumber, ifilenum)
                    Else
                        ' For an in-range value, one meas_event row is built with its location
                        ' keys taken from the paired location row. It is only added to the
                        ' in-memory table here and is written later in one update.
                        With InsMeasEventData.Tables.Item(0)
                            Dim MevRow As DataRow = .NewRow()
                            MevRow("Meas_Loc_Site") = Rsds5am1.Tables.Item(0).Rows(iRowCnt).Item("Meas_Loc_Site")
                            MevRow("Meas_Loc_Id") = Rsds5am1.Tables.Item(0).Rows(iRowCnt).Item("Meas_Loc_Id")
                            MevRow("gmt_event") = EventGMT
                            MevRow("ml_db_site") = Rsds5am1.Tables.Item(0).Rows(iRowCnt).Item("ml_db_site")
                            MevRow("ml_db_id") = Rsds5am1.Tables.Item(0).Rows(iRowCnt).Item("ml_db_id")
                            MevRow("ml_type_code") = Rsds5am1.Tables.Item(0).Rows(iRowCnt).Item("ml_type_code")
                            MevRow("gmt_last_updated") = ourGMT
                            MevRow("last_upd_db_site") = mGlobal_iSiteCode
                            MevRow("last_upd_db_id") = mGlobal_iDbId
                            MevRow("rstat_type_code") = 1
                            .Rows.Add(MevRow)
                        End With

                        ' This is the value row for the same location and gmt_event. It carries
                        ' the unit ids from the result row, the raw Result as data_value, and the
                        ' shared TechId.
                        With InsMeasEventDataData.Tables.Item(0)
                            Dim MeVDataRow As DataRow
                            MeVDataRow = .NewRow()
                            MeVDataRow("Meas_Loc_Site") = Rsds5am1.Tables.Item(0).Rows(iRowCnt).Item("Meas_Loc_Site")
                            MeVDataRow("Meas_Loc_Id") = Rsds5am1.Tables.Item(0).Rows(iRowCnt).Item("Meas_Loc_Id")
                            MeVDataRow("gmt_event") = EventGMT
                            MeVDataRow("eu_db_site") = row("eu_db_site")
                            MeVDataRow("eu_db_id") = row("eu_db_id")
                            MeVDataRow("eu_type_code") = row("eu_type_code")
                            MeVDataRow("lc_status") = 0
                            MeVDataRow("data_value") = row(1)
                            MeVDataRow("gmt_last_updated") = ourGMT
                            MeVDataRow("last_upd_db_site") = mGlobal_iSiteCode
                            MeVDataRow("last_upd_db_id") = mGlobal_iDbId
                            MeVDataRow("rstat_type_code") = 1

                            MeVDataRow("lc_belmemex_class_type_id") = 1
                            MeVDataRow("lc_belmemex_tech_type_id") = TechId
                            .Rows.Add(MeVDataRow)
                        End With
                    End If
                    iRowCnt = iRowCnt + 1
                Next
                ' The builders derive INSERT commands from each adapter's "select *" schema. Both
                ' tables are then passed together to UpdateInOneTransaction.
                CmdBuildr = New SqlClient.SqlCommandBuilder(InsMeasEventDataAdapter)
                CmdBuildr2 = New SqlClient.SqlCommandBuilder(InsMeasEventDataDataAdapter)
                UpdateInOneTransaction(CmdBuildr, InsMeasEventData, "InsMeasEvent", CmdBuildr2, InsMeasEventDataData, "InsMeasEventData")
                ' The datasets, adapters and builders are disposed only on this success path.
                InsMeasEventData.Dispose()
                InsMeasEventDataAdapter.Dispose()
                InsMeasEventDataData.Dispose()
                InsMeasEventDataDataAdapter.Dispose()
                CmdBuildr.Dispose()
                CmdBuildr2.Dispose()

                ' The test event is recorded with test type 8 for the section and test time, and
                ' only after the measurement rows have been written.
                Call InsertBelmemexTestEvent(AccessOleConnection, mGlobal_iSiteCode, AssetUUId, MachineNumber, ifilenum, MEventRow("TestDateTime"), True, _
                               MEventRow("belmemex_as_sect_id"), 8, 0, 0)


            End If


            System.Windows.Forms.Application.DoEvents()

            InsertResBankTest = True
        Catch ex As Exception
            ' Rows already saved by UpdateInOneTransaction remain if a later step, such as
            ' InsertBelmemexTestEvent, throws.
            InsertResBankTest = False
            ' The log entry uses Err, which reflects the caught exception, and includes the
            ' machine number to identify the failing asset.
            PrintLine(ifilenum, Now & vbNewLine & "Error Occurred In Function InsertResBankTest: " & Err.Description _
                    & vbNewLine & "Number: " & Err.Number _
                    & vbNewLine & "Source: " & Err.Source _
                    & vbNewLine & "Machine #: " & MachineNumber & vbNewLine)

        End Try

    End Function


End Class
