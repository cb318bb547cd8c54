' Copies motor records from an Access source into SQL Server asset_on_segment rows, one for each
' motor under a parent that has a matching asset UUID. getMotors reads the TreeMotor rows and lets
' SetOrder reorder them. For each motor it looks up the asset UUID and install date through
' KeyRefs joined to Machine, then writes one insert and two asset updates through RunSqlCommand on
' the shared SQL connection. Random_number supplies the session id shared by the insert and the
' active-session update. Any exception stops the remaining motors and is logged to the open file
' ifilenum with the last statement built.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.Data.SqlClient

Imports pjtConvert.clsUtil

Partial Public Class clsconvert

    Public Function getMotors(ByRef sParent As String, ByRef sFolder As String, ByRef sSegment As String, ByRef sSegmentName As String, ByRef AccessOleConnection As System.Data.OleDb.OleDbConnection, ByVal ifilenum As Short) As Boolean
        Dim sAssetUUID As String = ""
        Dim sDateInst As String = ""
        Dim sSQL As String = ""
        Dim sMiscSQL As String = ""
        Dim sSeverity As String = ""
        ' iOrder starts at 0 and rises only for motors with a UUID match, so lc_ordering_seq runs
        ' 1, 2, 3 over inserted rows and skips unmatched motors.
        Dim iOrder As Short
        Dim iSeverity As Short
        Dim MnumDB As New DataSet
        Dim MnumDB2 As New DataSet
        Dim AAdapter As OleDbDataAdapter
        Dim i As Object

        Try


            _progressFormInstance.lblProgress.Text = "Inserting Asset On Segment Data"
            System.Windows.Forms.Application.DoEvents()

            sSQL = "Select * from [" & mGlobal_sOrigDB & "].TreeMotor where MotParent = ?"
            AAdapter = New OleDbDataAdapter(sSQL, AccessOleConnection)
            AAdapter.SelectCommand.Parameters.AddWithValue("@MotParent", sParent)
            AAdapter.Fill(MnumDB, "Child")

            If MnumDB.Tables(0).Rows.Count > 0 Then
                ' The loop walks the rows in the order SetOrder returns, not the order the Access
                ' query produced.
                MnumDB = SetOrder(MnumDB, "Motor", ifilenum)

                For Each MnumDR As DataRow In MnumDB.Tables(0).Rows
                    ' A fresh DataSet each pass keeps Tables(0) to this motor's lookup alone;
                    ' reusing one would append rows, and Rows(0) would stay the first motor's.
                    MnumDB2 = New DataSet
                    'Get the Asset UUID
                    sSQL = "SELECT KeyRefs.asset_uuid, Machine.DateInst, Machine.Date FROM KeyRefs INNER JOIN [" & mGlobal_sOrigDB & "].Machine ON KeyRefs.keyval = Machine.KeyVal WHERE (((Machine.KeyVal)=?))"

                    AAdapter = New OleDbDataAdapter(sSQL, AccessOleConnection)
                    AAdapter.SelectCommand.Parameters.AddWithValue("@KeyVal", MnumDR.Item("KeyVal"))
                    AAdapter.Fill(MnumDB2, "AssetUUID")

                    If MnumDB2.Tables(0).Rows.Count > 0 Then

                        iOrder = iOrder + 1
                        sSeverity = GetNowGMT()

                        'get the installed date of the motor
                        If IsDBNull(MnumDB2.Tables(0).Rows(0).Item("DateInst")) Then
                            ' The install date falls back to Machine.Date when DateInst is null or
                            ' an empty string; either value passes through ConvertToGMT and then
                            ' FormatDate.
                            sDateInst = ConvertToGMT(MnumDB2.Tables(0).Rows(0).Item("Date"))
                            sDateInst = FormatDate(sDateInst)
                        Else
                            If CStr(MnumDB2.Tables(0).Rows(0).Item("DateInst")) = "" Then
                                sDateInst = ConvertToGMT(MnumDB2.Tables(0).Rows(0).Item("Date"))
                                sDateInst = FormatDate(sDateInst)
                            Else
                                sDateInst = ConvertToGMT(MnumDB2.Tables(0).Rows(0).Item("DateInst"))
                                sDateInst = FormatDate(sDateInst)
                            End If
                        End If

                        ' One value per motor is written as lc_session_id here and as
                        ' lc_active_session_id in the asset update, which links the two rows.
                        i = Random_number()
                        sAssetUUID = MnumDB2.Tables(0).Rows(0).Item("asset_uuid").ToString

                        ' These twelve values must follow the column order of the insert below,
                        ' with @segment_uuid filling the thirteenth column. Site code, order,
                        ' date, session id and timestamp are inlined as literals, and only the
                        ' three @ names are bound.
                        sSQL = "'" & mGlobal_iSiteCode & "', @asset_uuid, '" & mGlobal_iSiteCode & "', @segment_id" _
                               & ", " & iOrder & ", '" & sDateInst & "', " & i & ",1,'" & sSeverity & "', '" & mGlobal_iSiteCode _
                               & "', " & mGlobal_iDbId & ", 1"

                        sMiscSQL = "Insert into asset_on_segment (asset_org_site, asset_uuid, segment_site, segment_id, lc_ordering_seq, gmt_installed, lc_session_id, lc_install_status_id, gmt_last_updated, last_upd_db_site, last_upd_db_id, rstat_type_code, segment_uuid) values (" & sSQL & ", @segment_uuid)" & vbNewLine
                        ' segment_id is bound to sParent, the value the motors were selected by, segment_uuid to its segment's UUID.
                        RunSqlCommand(sMiscSQL, New SqlParameter("@asset_uuid", sAssetUUID), New SqlParameter("@segment_id", sParent), New SqlParameter("@segment_uuid", getSegmentUUIDFromGlobalDataTable(sParent)))

                        sMiscSQL = "Update asset set lc_active_session_id = " & i & " where asset_org_site = '" & mGlobal_iSiteCode & "' and UUID = @asset_uuid"
                        RunSqlCommand(sMiscSQL, New SqlParameter("@asset_uuid", sAssetUUID))

                        'changes for the condition field
                        iSeverity = 0

                        ' CondCode maps 0 to -1, 1 to 0, 2 to 1, 3 to 5 and 4 to 10; any other
                        ' code leaves the rank at 0.
                        Select Case MnumDR.Item("CondCode")
                            Case 0
                                iSeverity = -1
                            Case 1
                                iSeverity = 0
                            Case 2
                                iSeverity = 1
                            Case 3
                                iSeverity = 5
                            Case 4
                                iSeverity = 10
                        End Select

                        sSQL = "Update asset set lc_severity_rank = " & iSeverity & " where UUID = @asset_uuid"
                        RunSqlCommand(sSQL, New SqlParameter("@asset_uuid", sAssetUUID))

                    End If

                    ' Clearing the statement means an error in the next motor's lookup logs an
                    ' empty statement instead of the previous insert.
                    sMiscSQL = ""

                Next
            End If

        Catch excep As Exception
            ' Err here carries the caught exception's description, number and source.
            PrintLine(ifilenum, Now & vbNewLine & "Error Occurred In Function getMotors: " & Err.Description & vbNewLine & "Number: " & Err.Number & vbNewLine & "Source: " & Err.Source & vbNewLine & sMiscSQL)

        End Try

    End Function

    ''' <summary>
    ''' Opens the shared connection only when it is closed and leaves it open for later calls; the
    ''' command itself is disposed on exit.
    ''' </summary>
    Private Sub RunSqlCommand(ByVal sStatement As String, ByVal ParamArray parameters() As SqlParameter)
        Using cmd As New SqlCommand(sStatement, _sqlConnection)
            cmd.Parameters.AddRange(parameters)
            If _sqlConnection.State = System.Data.ConnectionState.Closed Then _sqlConnection.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Shared Function Random_number(Optional ByVal LONG_MAX As Long = 2000000000) As Long
        Dim my_rnum As Long

        Dim RandientDate As String = ""
        Dim RandientTime As String = ""

        Dim myDate As Integer ''yyyymmdd
        Dim myTime As Integer
        Dim myNumber As Integer
        Dim delta As Long

        Try
            'Value generated based on current Date in YYYYMMDD (20170205)
            RandientDate = FormatDateForRandom(Now, "yyyyMMdd")
            'substrating the current Time in HHmmss (165801) 
            RandientTime = FormatDateForRandom(Now, "HHmmss")

            myDate = CInt(RandientDate)
            myTime = CInt(RandientTime)
            ' A date such as 20170205 minus a time such as 165801 gives 20004404, which stays
            ' positive because HHmmss never exceeds 235959.
            myNumber = myDate - myTime

            delta = LONG_MAX - myNumber


            'Generate random number from 0 and delta 
            'Adds current YYYYMMDD to random number
            Randomize()
            ' With those numbers, delta is 2000000000 - 20004404 = 1979995596, so the result lies
            ' between 20170205 and 2000165801. Option Strict Off lets the date string add
            ' numerically, and CLng rounds the sum.
            my_rnum = CLng((delta * Rnd()) + RandientDate)
        Catch ex As Exception
            ' Any failure in formatting or conversion yields 0 as the session id.
            my_rnum = 0
        End Try

        Return my_rnum

    End Function

End Class
