' Copies one machine's test notes from a source OLE DB database into message tables in the SQL
' Server database on _sqlConnection, and supplies the lookups that remap section IDs, test types
' and note authors. InsertAssetNotes reads the notes joined to their machine and remaps each row's
' section and test type through conv_ref_Sections. It resolves the author through the in-memory
' agents table, gives the row a new GUID, and writes a Messages row, one or two typed data rows
' and an asset_msgs link. createAgentDataset must run, and its table must be filled, before
' GetAgentID can match any author name. The lookup and insert functions catch their own
' exceptions, write the details to the open log file ifilenum and return False rather than
' throwing.
Option Strict Off
Option Explicit On

Imports System
Imports System.Text
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports System.Drawing
Imports Util


Partial Public Class clsconvert

#Region " Local Variables"



#End Region

#Region " Private Functions"

    ''' <summary>
    ''' Migrates every TestNotes row whose KeyVal equals MachineNumber and links each resulting
    ''' message to the given asset. It returns False only when an exception escapes the loop. Rows
    ''' inserted before that point stay in the target database.
    ''' </summary>
    Public Function InsertAssetNotes(ByVal MachineNumber As String, _
                              ByVal asset_uuid As String, _
                              ByVal asset_org_site As String, _
                              ByRef AccessOleConnection As OleDbConnection, _
                              ByVal ifilenum As Short) As Boolean
        Dim SQLString As String = ""
        Dim ds As New DataSet
        Dim daImportDB As OleDbDataAdapter
        Dim dr As DataRow
        Dim msg_id As String = ""
        Dim org_agent_site As String = ""
        Dim agent_uuid As String = ""
        Dim msg_time As String = ""
        Dim MotorSectionID As String = ""
        Dim TestType As String = ""

        Try

            ' Only KeyVal is a parameter; the source database qualifier is built into the text.
            ' The join supplies MtrType, which both lookups below use to choose the motor-specific
            ' mapping.
            SQLString = "SELECT [TestNotes].[MtrSection], [TestNotes].[Date], [TestNotes].[Subject], [TestNotes].[User], [TestNotes].[Test Type], [TestNotes].[Notes], [Machine].[MtrType] From [" & mGlobal.mGlobal_sOrigDB & "].[TestNotes] INNER JOIN [" & mGlobal.mGlobal_sOrigDB & "].[Machine] ON TestNotes.KeyVal = Machine.KeyVal Where ([TestNotes].KeyVal = ?)"
            daImportDB = New OleDbDataAdapter(SQLString, AccessOleConnection)
            ' OLE DB binds by position, so the name is ignored and only the single ? receives this
            ' value; Nothing is sent as an empty string.
            daImportDB.SelectCommand.Parameters.AddWithValue("@KeyVal", If(MachineNumber, ""))
            daImportDB.Fill(ds, "TestNotes")

            For Each dr In ds.Tables("TestNotes").Rows
                Dim New_Notes As String
                Dim New_Section As String
                ' MotorSectionID and TestType are declared outside the loop. They are cleared for
                ' each row, so a failed or unmatched lookup leaves them empty.
                MotorSectionID = ""
                TestType = ""
                ' Both lookups return their result through the ByRef argument, and their Boolean
                ' results are not checked. A failed lookup therefore leaves the value cleared
                ' above and the row is still migrated.
                GetCorrectedSectionID(AccessOleConnection, dr("MtrSection"), dr("MtrType"), MotorSectionID, ifilenum)
                GetCorrectedTestType(AccessOleConnection, dr("Test Type"), dr("MtrType"), TestType, ifilenum)

                ' The new GUID is the shared key for the Messages row and for every data and
                ' asset_msgs row written for this note.
                msg_id = CreateMsgId()
                ' The same converted date is used as both the created and the last-updated time,
                ' and for every child row of this note.
                msg_time = Util.clsUtil.ConvertToGMTAndFormat(dr("Date"))
                ' The agent is resolved for every row, but the last branch below ignores it and
                ' always uses the administrator.
                GetAgentID(org_agent_site, agent_uuid, dr("User"), ifilenum)

                ' A null User or Subject is read as an empty string by the calls below, so the
                ' row is migrated as an ordinary note.
                If msg_id = "" Then
                ElseIf dr("User").ToString.ToLower.Trim = "system" And dr("Subject").ToString = "Condition Code Change" Then

                    ' Condition-code notes have their trailing text trimmed. The code is then
                    ' derived from the trimmed text and written as numeric data of nc type 3, with
                    ' no section or test type.
                    New_Notes = RemoveEndOfNotes(dr("Notes"), ifilenum)
                    New_Section = getConditionCode(New_Notes, ifilenum)

                    ' Stored as message type 7 under the resolved agent, with the trimmed notes as
                    ' the message body.
                    InsertTbl_Messages(msg_id, 1, 7, org_agent_site, agent_uuid, dr("subject").ToString, msg_time, New_Notes, msg_time, ifilenum)
                    InsertTbl_msg_num_data(msg_id, 3, New_Section, msg_time, ifilenum)
                    InsertTbl_asset_msgs(msg_id, asset_uuid, asset_org_site, msg_time, ifilenum)
                ElseIf dr("User").ToString.ToLower.Trim = "system" And dr("Subject").ToString = "Warning Levels Change" Then
                    ' Warning-level notes keep only the remapped section, as character data of nc
                    ' type 1, beside the trimmed notes.
                    New_Notes = RemoveEndOfNotes(dr("Notes"), ifilenum)

                    InsertTbl_Messages(msg_id, 1, 6, org_agent_site, agent_uuid, dr("subject").ToString, msg_time, New_Notes, msg_time, ifilenum)
                    ' MotorSectionID may be empty here; the row is inserted anyway.
                    InsertTbl_msg_chr_data(msg_id, 1, MotorSectionID, msg_time, ifilenum)
                    InsertTbl_asset_msgs(msg_id, asset_uuid, asset_org_site, msg_time, ifilenum)

                Else
                    If dr("User").ToString.ToLower.Trim = "system" Then
                    ElseIf dr("Subject").ToString = "Condition Code Change" Then
                    ElseIf dr("Subject").ToString = "Warning Levels Change" Then
                    End If

                    ' All other notes become message type 1 with the notes unchanged. They are
                    ' attributed to the administrator agent whoever wrote them.
                    InsertTbl_Messages(msg_id, 1, _
                                            1, _
                                            Administrator_Org_Agent_Site, _
                                            Administrator_Agent_UUID, _
                                            dr("subject").ToString, msg_time, dr("Notes"), msg_time, ifilenum)
                    ' The section goes in as character data of nc type 1 and the test type as nc
                    ' type 2; either may be an empty string.
                    InsertTbl_msg_chr_data(msg_id, 1, MotorSectionID, msg_time, ifilenum)
                    InsertTbl_msg_chr_data(msg_id, 2, TestType, msg_time, ifilenum)
                    InsertTbl_asset_msgs(msg_id, asset_uuid, asset_org_site, msg_time, ifilenum)

                End If

            Next dr
            daImportDB.Dispose()
            ' A False result from an insert helper does not stop the loop. That helper has already
            ' logged it, so True means only that the read and the loop finished.
            Return True

        Catch exc As Exception
            ' The log names the asset and the last message id produced, which identifies the note
            ' row that failed.
            PrintLine(ifilenum, Now & vbCrLf & "Error Occurred In Function InsertPreTestNotes: " & Err.Description & vbCrLf & "Number: " & Err.Number & vbCrLf & "Source: " & Err.Source & vbCrLf & " asset_uuid: " & asset_uuid & " asset_org_site:" & asset_org_site & " msg_id:" & msg_id & vbCrLf)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Adds one row to Messages and returns True once the adapter has sent it, or logs and returns
    ''' False.
    ''' </summary>
    Public Function InsertTbl_Messages(ByVal msg_id As String, _
                                       ByVal msg_class_id As String, _
                                       ByVal msg_type_id As String, _
                                       ByVal org_agent_site As String, _
                                       ByVal agent_uuid As String, _
                                       ByVal title As String, _
                                       ByVal gmt_created As String, _
                                       ByVal msg As String, _
                                       ByVal gmt_last_updated As String, _
                                       ByVal ifilenum As Short) As Boolean

        Dim ds As New DataSet
        Dim da As SqlDataAdapter
        Dim dr As DataRow
        Dim MsgEncoder As New ASCIIEncoding()

        Try

            Dim strSQL As String
            ' The always-false filter returns no rows but gives the DataTable the full Messages
            ' schema. SqlCommandBuilder needs that schema to generate the INSERT used by Update.
            strSQL = "SELECT * from Messages where 0 = 1"
            da = New SqlDataAdapter(strSQL, _sqlConnection)
            da.Fill(ds, "Messages")

            dr = ds.Tables("Messages").NewRow

            dr("UUID") = msg_id
            dr("msg_class_id") = msg_class_id
            dr("msg_type_id") = msg_type_id
            dr("org_agent_site") = org_agent_site
            dr("agent_uuid") = agent_uuid
            dr("title") = title
            dr("gmt_created") = gmt_created
            ' The message body is stored as ASCII bytes, so any non-ASCII character becomes '?'. A
            ' Nothing msg makes GetBytes throw, which is logged and returns False.
            dr("data_value") = MsgEncoder.GetBytes(msg)
            dr("gmt_last_updated") = gmt_last_updated
            ' This fixed site literal is the same one written by the other insert helpers and by
            ' GetAgentID for the system agent.
            dr("last_upd_db_site") = "000003F0066FD34F"
            dr("last_upd_db_id") = 1
            dr("rstat_type_code") = 1
            dr("lc_IsPending") = 0

            ds.Tables("Messages").Rows.Add(dr)
            Dim daCommand As New SqlCommandBuilder(da)
            ' Update opens _sqlConnection itself if it is closed and closes it again afterwards.
            da.Update(ds, "Messages")
            daCommand.Dispose()
            da.Dispose()
            Return True
        Catch exc As Exception
            PrintLine(ifilenum, Now & vbCrLf & "Error Occurred In Function InsertTbl_Message: " & Err.Description & vbCrLf & "Number: " & Err.Number & vbCrLf & "Source: " & Err.Source & vbCrLf & " msg_id:" & msg_id & vbCrLf)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Inserts one character-data row for a message. Columns other than the four parameters are
    ''' fixed literals shared with InsertTbl_msg_num_data.
    ''' </summary>
    Public Function InsertTbl_msg_chr_data(ByVal msg_id As String, _
                                           ByVal belmemex_msg_nc_type_id As String, _
                                           ByVal data_value As String, _
                                           ByVal gmt_last_updated As String, _
                                           ByVal ifilenum As Short) As Boolean
        Dim strSQL As String

        Try

            strSQL = "Insert into msg_chr_data (UUID, belmemex_msg_nc_type_id, data_value, gmt_last_updated, eu_db_site, eu_db_id, eu_type_code, last_upd_db_site, last_upd_db_id, rstat_type_code, lc_IsPending) " & _
                    "values (@UUID, @nc_type_id, @data_value, @gmt_last_updated, '0000000000000000', 0, 241, '000003F0066FD34F', 1, 1 , 0)"
            Using cmd As New SqlCommand(strSQL, _sqlConnection)
                ' Any Nothing argument is sent as an empty string rather than NULL.
                cmd.Parameters.AddWithValue("@UUID", If(msg_id, ""))
                cmd.Parameters.AddWithValue("@nc_type_id", If(belmemex_msg_nc_type_id, ""))
                cmd.Parameters.AddWithValue("@data_value", If(data_value, ""))
                cmd.Parameters.AddWithValue("@gmt_last_updated", If(gmt_last_updated, ""))
                ' A failed insert throws out of ExecuteInsertCommand into the Catch below, which
                ' logs it and returns False.
                ExecuteInsertCommand(cmd)
            End Using
            Return True

        Catch exc As Exception
            PrintLine(ifilenum, Now & vbCrLf & "Error Occurred In Function InsertTbl_msg_chr_data: " & Err.Description & vbCrLf & "Number: " & Err.Number & vbCrLf & "Source: " & Err.Source & vbCrLf & " msg_id:" & msg_id & vbCrLf)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Same as InsertTbl_msg_chr_data but targets msg_num_data. data_value is passed as a string,
    ''' so the server converts it to the column's type.
    ''' </summary>
    Public Function InsertTbl_msg_num_data(ByVal msg_id As String, _
                                           ByVal belmemex_msg_nc_type_id As String, _
                                           ByVal data_value As String, _
                                           ByVal gmt_last_updated As String, _
                                           ByVal ifilenum As Short) As Boolean
        Dim strSQL As String

        Try

            strSQL = "Insert into msg_num_data (UUID, belmemex_msg_nc_type_id, data_value, gmt_last_updated, eu_db_site, eu_db_id, eu_type_code, last_upd_db_site, last_upd_db_id, rstat_type_code, lc_IsPending) " & _
                    "values (@UUID, @nc_type_id, @data_value, @gmt_last_updated, '0000000000000000', 0, 241, '000003F0066FD34F', 1, 1 , 0)"
            Using cmd As New SqlCommand(strSQL, _sqlConnection)
                cmd.Parameters.AddWithValue("@UUID", If(msg_id, ""))
                cmd.Parameters.AddWithValue("@nc_type_id", If(belmemex_msg_nc_type_id, ""))
                cmd.Parameters.AddWithValue("@data_value", If(data_value, ""))
                cmd.Parameters.AddWithValue("@gmt_last_updated", If(gmt_last_updated, ""))
                ExecuteInsertCommand(cmd)
            End Using
            Return True

        Catch exc As Exception
            PrintLine(ifilenum, Now & vbCrLf & "Error Occurred In Function InsertTbl_msg_num_data: " & Err.Description & vbCrLf & "Number: " & Err.Number & vbCrLf & "Source: " & Err.Source & vbCrLf & " msg_id:" & msg_id & vbCrLf)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Links a message GUID to an asset. Without this row the message is not attached to any asset.
    ''' </summary>
    Public Function InsertTbl_asset_msgs(ByVal msg_id As String, _
                                         ByVal asset_uuid As String, _
                                         ByVal asset_org_site As String, _
                                         ByVal gmt_last_updated As String, _
                                         ByVal ifilenum As Short) As Boolean
        Dim strSQL As String

        Try
            strSQL = "Insert into asset_msgs (msg_uuid, asset_uuid, asset_org_site, gmt_last_updated, last_upd_db_site, last_upd_db_id, rstat_type_code, lc_IsPending) " & _
                    "values (@msg_uuid, @asset_uuid, @asset_org_site, @gmt_last_updated, '000003F0066FD34F', 1, 1 , 0)"
            Using cmd As New SqlCommand(strSQL, _sqlConnection)
                cmd.Parameters.AddWithValue("@msg_uuid", If(msg_id, ""))
                cmd.Parameters.AddWithValue("@asset_uuid", If(asset_uuid, ""))
                cmd.Parameters.AddWithValue("@asset_org_site", If(asset_org_site, ""))
                cmd.Parameters.AddWithValue("@gmt_last_updated", If(gmt_last_updated, ""))
                ExecuteInsertCommand(cmd)
            End Using
            Return True

        Catch exc As Exception
            PrintLine(ifilenum, Now & vbCrLf & "Error Occurred In Function InsertTbl_asset_msgs: " & Err.Description & vbCrLf & "Number: " & Err.Number & vbCrLf & "Source: " & Err.Source & vbCrLf & "AssetOrgSite: " & asset_org_site & " asset_uuid:" & asset_uuid & " msg_id:" & msg_id & vbCrLf)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs a command on _sqlConnection and leaves the connection in the state it found it. A
    ''' caller that keeps the connection open across many inserts is therefore not disturbed.
    ''' </summary>
    Private Sub ExecuteInsertCommand(ByVal cmd As SqlCommand)
        Dim wasClosed As Boolean = (_sqlConnection.State = ConnectionState.Closed)
        If wasClosed Then _sqlConnection.Open()
        Try
            cmd.ExecuteNonQuery()
        Finally
            ' Finally closes a connection it opened even when ExecuteNonQuery throws; the
            ' exception still reaches the caller's Catch.
            If wasClosed Then _sqlConnection.Close()
        End Try
    End Sub


    ''' <summary>
    ''' Replaces _dsAgents with an empty table. GetAgentID filters on these column names, so rows
    ''' must be added to this table before any author can be matched.
    ''' </summary>
    Public Sub createAgentDataset()
        '
        'The Agents Dataset
        '
        _dsAgents = New DataSet("Agents")
        _dsAgents.Tables.Add("Agents")
        _dsAgents.Tables("Agents").Columns.Add("org_agent_site", GetType(String))
        _dsAgents.Tables("Agents").Columns.Add("agent_uuid", GetType(String))
        _dsAgents.Tables("Agents").Columns.Add("agent_name", GetType(String))

    End Sub

    ''' <summary>
    ''' Returns a new random GUID in its default hyphenated text form; being Shared, it can be
    ''' called without an instance.
    ''' </summary>
    Public Shared Function GUIDAsString() As String

        'create an instance of a GUID
        Dim tmpGUID As New System.Guid

        'call the instances shared NewGuid function 
        tmpGUID = System.Guid.NewGuid()

        'return the resulting GUID
        Return tmpGUID.ToString()

    End Function

    ''' <summary>
    ''' Produces the message key used by InsertAssetNotes in the same way as GUIDAsString, so each
    ''' call yields a new, unique value.
    ''' </summary>
    Public Function CreateMsgId() As String

        'create an instance of a GUID
        Dim tmpGUID As New System.Guid

        'call the instances shared NewGuid function 
        tmpGUID = System.Guid.NewGuid()

        'return the resulting GUID
        Return tmpGUID.ToString()

    End Function

    ''' <summary>
    ''' Maps a source section number to a target section ID for a motor type. It tries
    ''' conv_ref_Sections first and otherwise uses the built-in table below.
    ''' </summary>
    Public Function GetCorrectedSectionID(ByRef AccessOleConnection As OleDbConnection, _
                                          ByVal WinvisSectionID As String, _
                                          ByVal WinvisMotorType As String, _
                                          ByRef ReconSectionID As String, _
                                          ByVal ifilenum As Short) As Boolean
        Dim ds As New DataSet
        Dim SqlSections As String
        Try
            SqlSections = "SELECT distinct conv_ref_Sections.belmemex_as_sect_id FROM conv_ref_Sections " & _
                          "WHERE (((conv_ref_Sections.wv_section) = ? and " & _
                          "(conv_ref_Sections.belmemex_as_type_id) = ?))"
            Dim daOleMachine As New OleDbDataAdapter(SqlSections, AccessOleConnection)
            ' The parameters are positional, so they must stay in the same order as the two ?
            ' markers.
            daOleMachine.SelectCommand.Parameters.AddWithValue("@wv_section", If(WinvisSectionID, ""))
            daOleMachine.SelectCommand.Parameters.AddWithValue("@belmemex_as_type_id", If(WinvisMotorType, ""))
            daOleMachine.Fill(ds, "Sections")

            Dim selrows As DataRow()
            ' An empty filter returns every row. If the mapping table has several distinct IDs for
            ' one pair, the first returned is used.
            selrows = ds.Tables("Sections").Select("")
            If selrows.Length > 0 Then
                ReconSectionID = selrows(0)("belmemex_as_sect_id")
            Else
                ' With Option Strict Off, the string is compared as a number: "06" matches Case 6,
                ' while "" or non-numeric text throws. That exception is logged, False is returned
                ' and ReconSectionID is left unchanged.
                Select Case WinvisSectionID
                    Case 0, 99
                        ReconSectionID = ""
                    ' For Cases 1 to 6, a motor type outside 1 to 4 assigns nothing, so the
                    ' caller's cleared value stays. Example: section 2, motor type 3, no table row
                    ' gives 6; section 6, motor type 4 gives 12.
                    Case 1
                        If WinvisMotorType = 1 Then
                            ReconSectionID = 1
                        ElseIf WinvisMotorType = 2 Then
                            ReconSectionID = 2
                        ElseIf WinvisMotorType = 3 Then
                            ReconSectionID = 8
                        ElseIf WinvisMotorType = 4 Then
                            ReconSectionID = ""
                        End If
                    Case 2
                        If WinvisMotorType = 1 Then
                            ReconSectionID = ""
                        ElseIf WinvisMotorType = 2 Then
                            ReconSectionID = 3
                        ElseIf WinvisMotorType = 3 Then
                            ReconSectionID = 6
                        ElseIf WinvisMotorType = 4 Then
                            ReconSectionID = ""
                        End If
                    Case 3
                        If WinvisMotorType = 1 Then
                            ReconSectionID = ""
                        ElseIf WinvisMotorType = 2 Then
                            ReconSectionID = ""
                        ElseIf WinvisMotorType = 3 Then
                            ReconSectionID = 7
                        ElseIf WinvisMotorType = 4 Then
                            ReconSectionID = ""
                        End If
                    Case 4
                        If WinvisMotorType = 1 Then
                            ReconSectionID = ""
                        ElseIf WinvisMotorType = 2 Then
                            ReconSectionID = ""
                        ElseIf WinvisMotorType = 3 Then
                            ReconSectionID = ""
                        ElseIf WinvisMotorType = 4 Then
                            ReconSectionID = 5
                        End If
                    Case 5
                        If WinvisMotorType = 1 Then
                            ReconSectionID = ""
                        ElseIf WinvisMotorType = 2 Then
                            ReconSectionID = ""
                        ElseIf WinvisMotorType = 3 Then
                            ReconSectionID = ""
                        ElseIf WinvisMotorType = 4 Then
                            ReconSectionID = 4
                        End If
                    Case 6
                        If WinvisMotorType = 1 Then
                            ReconSectionID = 1
                        ElseIf WinvisMotorType = 2 Then
                            ReconSectionID = 2
                        ElseIf WinvisMotorType = 3 Then
                            ReconSectionID = 8
                        ElseIf WinvisMotorType = 4 Then
                            ReconSectionID = 12
                        End If
                    Case Else
                        ' Unlisted sections pass through unchanged; for example "7" comes back as
                        ' "7".
                        ReconSectionID = WinvisSectionID
                End Select
            End If

            Return True
        Catch exc As Exception
            PrintLine(ifilenum, Now & vbCrLf & "Error Occurred In Function GetCorrectedSectionID: " & Err.Description & vbCrLf & "Number: " & Err.Number & vbCrLf & "Source: " & Err.Source & vbCrLf & "WinvisSectionID: " & WinvisSectionID & " WinvisMotorType: " & WinvisMotorType & vbCrLf)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Maps a source test type through conv_ref_Sections for the motor type. There is no
    ''' motor-specific fallback: 0 and 99 become empty, and any other value passes through.
    ''' </summary>
    Public Function GetCorrectedTestType(ByRef AccessOleConnection As OleDbConnection, _
                                         ByVal WinvisTestType As String, _
                                         ByVal WinvisMotorType As String, _
                                         ByRef ReconTestType As String, _
                                         ByVal ifilenum As Short) As Boolean
        Dim ds As New DataSet
        Dim SqlSections As String
        Try
            SqlSections = "SELECT distinct conv_ref_Sections.test_type_id FROM conv_ref_Sections " & _
                          "WHERE (((conv_ref_Sections.wv_test_type) = ? and " & _
                          "(conv_ref_Sections.belmemex_as_type_id) = ?))"
            Dim daOleMachine As New OleDbDataAdapter(SqlSections, AccessOleConnection)
            daOleMachine.SelectCommand.Parameters.AddWithValue("@wv_test_type", If(WinvisTestType, ""))
            daOleMachine.SelectCommand.Parameters.AddWithValue("@belmemex_as_type_id", If(WinvisMotorType, ""))
            daOleMachine.Fill(ds, "Sections")
            Dim selrows As DataRow()
            selrows = ds.Tables("Sections").Select("")
            If selrows.Length > 0 Then
                ' The first matching row wins when several distinct test_type_id values exist.
                ReconTestType = selrows(0)("test_type_id")
            ElseIf WinvisTestType = 0 Or WinvisTestType = 99 Then
                ReconTestType = ""
            Else
                ReconTestType = WinvisTestType
            End If
            Return True
        Catch exc As Exception

            PrintLine(ifilenum, Now & vbCrLf & "Error Occurred In Function GetCorrectedSectionID: " & Err.Description & vbCrLf & "Number: " & Err.Number & vbCrLf & "Source: " & Err.Source & vbCrLf & "WinvisTestType: " & WinvisTestType & " WinvisMotorType: " & WinvisMotorType & vbCrLf)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Resolves a note's User value to an agent site and UUID, written to the ByRef arguments.
    ''' Every path, including failure, leaves both set.
    ''' </summary>
    Public Function GetAgentID(ByRef org_agent_site As String, _
                               ByRef agent_uuid As String, _
                               ByVal agent_name As Object, _
                               ByVal ifilenum As Short) As Boolean
        Try
            ' A null or missing name is attributed to the administrator.
            If agent_name Is DBNull.Value Then
                org_agent_site = Administrator_Org_Agent_Site
                agent_uuid = Administrator_Agent_UUID
            ElseIf agent_name Is Nothing Then
                org_agent_site = Administrator_Org_Agent_Site
                agent_uuid = Administrator_Agent_UUID
            ElseIf agent_name.ToString.ToLower.Trim = "system" Then
                org_agent_site = "000003F0066FD34F"
                agent_uuid = System.Guid.Empty.ToString()
            Else
                ' Apostrophes are doubled so the name forms a valid DataTable filter literal. The
                ' name is not trimmed, and the match follows the DataSet's case-sensitivity
                ' setting.
                Dim drAgents() As DataRow = _dsAgents.Tables("Agents").Select("agent_name = '" & agent_name.ToString.Replace("'", "''") & "'")
                If drAgents.Length > 0 Then
                    org_agent_site = drAgents(0)("org_agent_site")
                    agent_uuid = drAgents(0)("agent_uuid").ToString
                Else
                    ' Unknown names fall back to the administrator.
                    org_agent_site = Administrator_Org_Agent_Site
                    agent_uuid = Administrator_Agent_UUID
                End If
            End If

        Catch exc As Exception
            ' An exception, including _dsAgents never having been created, still leaves the
            ' administrator identity in place before False is returned.
            PrintLine(ifilenum, Now & vbCrLf & "Error Occurred In Function GetAgentID: " & Err.Description & vbCrLf & "Number: " & Err.Number & vbCrLf & "Source: " & Err.Source & vbCrLf & "agent_name: " & agent_name & vbCrLf)
            org_agent_site = Administrator_Org_Agent_Site
            agent_uuid = Administrator_Agent_UUID
            Return False
        End Try
    End Function


#End Region

End Class
