' Builds the data tables behind the EAC site manager grids and fills them from database lookups.
' buildTasksDataTable queries one EAC's task queue and looks up each row in the EAM list, test
' types and agent list to turn codes and UUIDs into readable text, then hands back a new table
' through its ByRef parameter. updateSCMDataGridViewWithSelectedNode clears the detail text boxes
' and, depending on the depth of the selected tree node, refills the shared _DGVDTSrc table with
' module rows or segment field/value rows and binds it to SCMDGV. Each build helper creates an
' empty table with fixed columns, and each add helper appends one row to it, so a build call must
' come first. Most methods catch and drop exceptions, so a failure leaves an empty or partly
' filled table rather than an error.
Imports System.ComponentModel

Imports AssetManager.UserInterfaceManager
Imports belmemex.util

Imports eacDefinitions

Namespace belmemex.assetmanager
    Partial Public Class FormEACSiteManager
        Inherits Global.belmemex.util.BelmemexForm

        ''' <summary>
        ''' Always replaces the caller's table with a new "Tasks" table before querying, so if the
        ''' query fails the caller still gets an empty table with all ten columns. Either
        ''' incomplete_only selects unfinished tasks, or filter_by_hours sets a UTC cutoff for the
        ''' request time.
        ''' </summary>
        Private Sub buildTasksDataTable(ByRef source_datatable As DataTable, eac_uuid As String, Optional filter_by_hours As Integer = 24, Optional incomplete_only As Boolean = False)

            Dim ds As New DataSet
            Dim cust_info_ds As New DataSet

            'UPSYNC 
            'Note:  This is kind of unnecessary when we come down from a CSVC 
            'we can trust what we get from this interface as it hits the DB 
            Dim type_name As String, action_name As String
            Dim test_type_row() As DataRow
            Dim eam_row() As DataRow
            Dim gmt_date_time As Date
            Dim gmt_date_time_str As String
            ' Used as a scratch name holder for both the requester and canceller lookups, and
            ' reset to "Unavailable" before each lookup so one row's name cannot carry over to the
            ' next.
            Dim DEFAULT_USER_NAME As String = "Unavailable"
            Dim agent_row() As DataRow
            Dim completed_filter As String = ""

            ' Columns are added by name only, so every column holds strings and the grid sorts
            ' them as text.
            source_datatable = New DataTable("Tasks")
            source_datatable.Columns.Add("Task UUID")
            source_datatable.Columns.Add("EAM")
            source_datatable.Columns.Add("Task Type")
            source_datatable.Columns.Add("Request Time")
            source_datatable.Columns.Add("Test Type")
            source_datatable.Columns.Add("Attempts")
            source_datatable.Columns.Add("Completed")
            source_datatable.Columns.Add("Status")
            source_datatable.Columns.Add("Requested By")
            source_datatable.Columns.Add("Cancelled By")
            source_datatable.AcceptChanges()

            Try
                ' The agent list is loaded once, before the loop, and every row's requester and
                ' canceller are looked up in its first table.
                cust_info_ds = References.Pdo.getBelmeMexAgentList()
                ' Incomplete mode passes "0" as the completed filter and no time string. Otherwise
                ' the cutoff is now in UTC minus filter_by_hours, e.g. 24 hours at 15:00 UTC gives
                ' 15:00 UTC the previous day.
                If incomplete_only = True Then
                    completed_filter = "0"
                    gmt_date_time_str = ""
                Else
                    gmt_date_time = DateTime.Now
                    gmt_date_time = gmt_date_time.ToUniversalTime
                    gmt_date_time = gmt_date_time.AddHours(-filter_by_hours)
                    gmt_date_time_str = Global.belmemex.util.General.convertTestDateTimeStandardFormat(gmt_date_time.ToString, Global.belmemex.util.General.BELMEMEX_GlobalDateTimeFormatEnum.GlobalStandard)
                End If
                ' Only the EAC UUID, the completed filter and the cutoff string are passed. The
                ' remaining positional arguments are left at their defaults.
                ds = References.Pdo.getEACTaskQueueWithNoDataValue(,
                                        eac_uuid,
                                        ,
                                        ,
                                        completed_filter,
                                        ,
                                        ,
                                        gmt_date_time_str)


                ' If the result has no first table, the exception goes to the outer Catch and the
                ' Tasks table stays empty.
                If ds.Tables(0).Rows.Count > 0 Then
                    Dim eam_list_ds As New DataSet
                    eam_list_ds = References.Pdo.getEAMList
                    ' An empty filter keeps every row, and the sort puts the newest request first,
                    ' which sets the order of rows in the grid.
                    Dim dv As DataRow() = ds.Tables(0).Select("", "gmt_request_time desc")
                    For Each row As DataRow In dv
                        ' Lets the form process pending window messages between rows, so the UI
                        ' stays responsive while a long queue is converted.
                        Application.DoEvents()
                        Dim new_dr As DataRow = source_datatable.NewRow
                        Dim deployed_asset_name As String = ""
                        ' The EAM column is left blank when the EAM list is missing or the task
                        ' has no eam_uuid. It becomes "Unavailable" only when a UUID is present
                        ' but not found in the list.
                        If Not eam_list_ds Is Nothing Then
                            If eam_list_ds.Tables.Count > 0 Then
                                If Not String.IsNullOrEmpty(row("eam_uuid").ToString) Then
                                    eam_row = eam_list_ds.Tables(0).Select("UUID='" & row("eam_uuid").ToString & "'")
                                    If eam_row.Length > 0 Then
                                        deployed_asset_name = eam_row(0)("user_tag_ident").ToString.Trim
                                    Else
                                        deployed_asset_name = "Unavailable"
                                    End If
                                End If
                            End If
                        End If
                        new_dr("EAM") = deployed_asset_name
                        type_name = ""
                        ' Known numeric action codes 0 to 16 map to labels, and any other code is
                        ' shown as it is. When the code is empty, the type is the noun name of the
                        ' BOD parsed from data_value, and it stays blank if parsing throws.
                        If Not String.IsNullOrEmpty(row("eam_action_type").ToString) Then
                            Select Case row("eam_action_type").ToString
                                Case "0"
                                    type_name = "Asset Configuration Change"
                                Case "1"
                                    type_name = "Asset Linked to PdMAEYE Segment"
                                Case "2"
                                    type_name = "Downsync PdMAEYE Config to Controller"
                                Case "3"
                                    type_name = "PdMAEYE Unlinked from Segment"
                                Case "4"
                                    type_name = "PdMAEYE Name Changed"
                                Case "5"
                                    type_name = "PdMAEYE Added to Segment"
                                Case "6"
                                    type_name = "On Demand Test"
                                Case "7"
                                    type_name = "Asset Deleted on Network"
                                Case "8"
                                    type_name = "Scheduled Test Upload"
                                Case "9"
                                    type_name = "PdMAEYE Config Upload from Controller"
                                Case "10"
                                    type_name = "MEvent Data Request"
                                Case "11"
                                    type_name = "Upload Test Request"
                                Case "12"
                                    type_name = "Downsync Controller Schedule"
                                Case "13"
                                    type_name = "PdMAEYE Inrush Pre-Trigger"
                                Case "14"
                                    type_name = "PdMAEYE Clear Local Database"
                                Case "15"
                                    type_name = "EAC Restart"
                                Case "16"
                                    type_name = "EAM Deletion"
                                Case Else
                                    type_name = row("eam_action_type").ToString
                            End Select
                        Else
                            Try
                                'UPSYNC
                                Dim task_bod As New bodInterface(row("data_value").ToString)
                                type_name = task_bod.getNounName
                            Catch ex As Exception

                            End Try

                        End If
                        new_dr("Task Type") = type_name
                        action_name = ""
                        ' Looks up the test name by ID in the preloaded test type table. The cell
                        ' stays blank when the ID is empty or has no match.
                        If Not String.IsNullOrEmpty(row("test_type_id").ToString) Then
                            ' _belmemexTestTypeDS must be loaded before this runs; if it is
                            ' Nothing, the outer Catch ends the build and the table keeps only the
                            ' rows added so far.
                            test_type_row = _belmemexTestTypeDS.Tables(0).Select("test_type_id='" & row("test_type_id").ToString & "'")
                            If test_type_row.Length > 0 Then
                                action_name = test_type_row(0)("test_name").ToString
                            End If
                        End If
                        new_dr("Test Type") = action_name
                        ' An empty attempts value is shown as "0" instead of a blank cell.
                        If Not String.IsNullOrEmpty(row("attempts").ToString) Then
                            new_dr("Attempts") = row("attempts").ToString
                        Else
                            new_dr("Attempts") = "0"
                        End If
                        Application.DoEvents()
                        Dim status As String = "In Queue"

                        Dim completed As String = "Completed"
                        ' Only finished tasks get their status decoded; an unfinished task shows
                        ' "In Progress" with status "In Queue", unless the user has cancelled it.
                        If row("completed").ToString = "0" Then
                            completed = "In Progress"
                            If row("status").ToString = "2" Then
                                status = "User Cancelled"
                                completed = "Cancel In Progress"
                            End If
                        Else
                            ' For finished tasks, status codes 0 to 5 map to text. An empty or
                            ' unknown code keeps the default "In Queue" even though Completed
                            ' reads "Completed".
                            If Not String.IsNullOrEmpty(row("status").ToString) Then
                                Select Case row("status").ToString
                                    Case "0"
                                        status = "Passed"
                                    Case "1"
                                        status = "Failed"
                                    Case "2"
                                        status = "User Cancelled"
                                        If row("completed").ToString = "0" Then
                                            completed = "Cancel In Progress"
                                        End If
                                        Try
                                            DEFAULT_USER_NAME = "Unavailable"
                                            ' Cancelled By is filled only on this path, a finished
                                            ' task with status 2. A cancel still in progress
                                            ' leaves the cell blank.
                                            If Not row("cancelled_agent_uuid") Is DBNull.Value Then
                                                agent_row = cust_info_ds.Tables(0).Select("agent_uuid='" & row("cancelled_agent_uuid").ToString & "'")
                                                If agent_row.Length > 0 Then
                                                    DEFAULT_USER_NAME = agent_row(0)("first_name").ToString & " " & agent_row(0)("last_name").ToString
                                                End If
                                            End If
                                            new_dr("Cancelled By") = DEFAULT_USER_NAME
                                        Catch ex As Exception

                                        End Try
                                    Case "3"
                                        status = "Controller Cancelled"
                                    Case "4"
                                        status = "Upload Failed"
                                    Case "5"
                                        status = "No Asset Found"
                                    Case Else
                                End Select
                            End If
                        End If
                        new_dr("Completed") = completed
                        new_dr("Status") = status
                        new_dr("Task UUID") = row("task_uuid").ToString
                        ' The request time is copied as the stored string, with no conversion to
                        ' local time.
                        new_dr("Request Time") = row("gmt_request_time").ToString
                        DEFAULT_USER_NAME = "Unavailable"
                        ' The requester lookup has no inner Try, so a failure here goes to the
                        ' outer Catch and stops the build at this row.
                        agent_row = cust_info_ds.Tables(0).Select("agent_uuid='" & row("agent_uuid").ToString & "'")
                        If agent_row.Length > 0 Then
                            DEFAULT_USER_NAME = agent_row(0)("first_name").ToString & " " & agent_row(0)("last_name").ToString
                        End If
                        new_dr("Requested By") = DEFAULT_USER_NAME
                        Application.DoEvents()
                        ' The row is added only after every cell is set, so an exception part way
                        ' through drops this row and all later ones.
                        source_datatable.Rows.Add(new_dr)
                    Next
                End If
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Shows details for the tree selection. Level 1 is an EAC, level 2 lists the modules under
        ''' it, and level 3 shows one segment's connection fields. The root node at level 0 only
        ''' clears the text boxes.
        ''' </summary>
        Private Sub updateSCMDataGridViewWithSelectedNode()
            Try
                nameTB.Text = ""
                guidTB.Text = ""
                gmtLastContactedTB.Text = ""
                If Not eacTV.SelectedNode Is Nothing Then
                    Dim level As Integer = eacTV.SelectedNode.Level
                    If level > 0 Then
                        'level > 0 are tree nodes referring to EACs as defined in the database
                        'the level 0 node refers to the TANS System and other tabs handle interactions with siteManager at the TANS level

                        Dim eam_obj As eacEAMTag = CType(eacTV.SelectedNode.Tag, eacEAMTag)
                        nameTB.Text = eam_obj.user_tag_ident
                        guidTB.Text = eam_obj.UUID
                        Select Case level
                            Case 1
                                setEACTextBoxLastSeenGMT(eam_obj.UUID, 1)
                                ipFilterTB.Text = eam_obj.ip_filter

                            Case 2
                                ' The last-seen time comes from the parent node's UUID, while the
                                ' module rows come from this node's own scm_list.
                                Dim eam_uuid As String = eacTV.SelectedNode.Parent.Tag.UUID
                                setEACTextBoxLastSeenGMT(eam_uuid, 2)

                                ' _DGVDTSrc is rebuilt before rows are added, which discards
                                ' whatever the previous selection had bound.
                                buildSCMDataTable(_DGVDTSrc)
                                For Each ea As scmTag In eam_obj.scm_list
                                    addSCMDataTableRow(_DGVDTSrc, ea)
                                    Application.DoEvents()
                                Next
                                SCMDGV.DataSource = _DGVDTSrc
                                ' Sorts on column 0, "Slot", which holds text, so slots sort as
                                ' strings, e.g. "10" before "2".
                                SCMDGV.Sort(SCMDGV.Columns(0), ListSortDirection.Ascending)
                                SCMDGV.Refresh()
                            Case 3
                                buildSegmentConnectionDataTable(_DGVDTSrc)
                                Dim ds As New DataSet()

                                ' Non-virtual parent segments are joined in ascending
                                ' segment_level order under the root node's text. For example,
                                ' root "Site" with parents "A" and "B" gives "Site\A\B". No Full
                                ' Path row is added when there are no parents.
                                ds = PdO.getBelmeMexSegmentParentsList("", eam_obj.UUID)
                                If ds.Tables(0).Rows.Count > 0 Then

                                    Dim parent_path As String = eacTV.Nodes(0).Text
                                    Dim dv As DataRow() = ds.Tables(0).Select("is_virtual='0'", "segment_level asc")
                                    For Each parent_row As DataRow In dv
                                        parent_path = parent_path & "\" & parent_row.Item("user_tag_ident").ToString
                                        Application.DoEvents()
                                    Next
                                    Dim parent_path_row As DataRow = _DGVDTSrc.NewRow
                                    parent_path_row("Field") = "Full Path"
                                    parent_path_row("Value") = parent_path
                                    _DGVDTSrc.Rows.Add(parent_path_row)
                                End If

                                ds = New DataSet()
                                ' Adds eight field rows in a fixed order, each read from the first
                                ' result row. Only Segment Has Drive is shown as Yes/No.
                                ds = PdO.getSegmentConnectionInfo(eam_obj.UUID)
                                If ds.Tables(0).Rows.Count > 0 Then
                                    addSegmentTableRow(_DGVDTSrc, "PdMAEYE Asset Assignment", "channel_on_seg_asset_assignment", ds.Tables(0))
                                    addSegmentTableRow(_DGVDTSrc, "PdMAEYE Configuration UUID", "config_uuid", ds.Tables(0))
                                    addSegmentTableRow(_DGVDTSrc, "Segment Asset Type", "belmemex_as_type_name", ds.Tables(0))
                                    addSegmentTableRow(_DGVDTSrc, "Segment Has Drive", "segment_has_drive", ds.Tables(0), True)
                                    addSegmentTableRow(_DGVDTSrc, "Segment Schedule", "sched_config_uuid", ds.Tables(0))
                                    addSegmentTableRow(_DGVDTSrc, "Segment Channel", "channel_uuid", ds.Tables(0))
                                    addSegmentTableRow(_DGVDTSrc, "Asset Name", "asset_name", ds.Tables(0))
                                    addSegmentTableRow(_DGVDTSrc, "Asset UUID", "asset_uuid", ds.Tables(0))
                                    Application.DoEvents()
                                End If
                                SCMDGV.DataSource = _DGVDTSrc
                                ' This styling is set only on the level 3 path, so after a level 3
                                ' view it stays on the grid for later level 2 views.
                                SCMDGV.AlternatingRowsDefaultCellStyle.BackColor = Color.LightBlue
                                SCMDGV.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells

                                SCMDGV.AllowUserToAddRows = False
                                SCMDGV.Refresh()
                        End Select
                    End If
                End If
            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' Needs a table built by buildSCMDataTable, because the cell names must match its columns.
        ''' AcceptChanges after each add marks the row unchanged right away.
        ''' </summary>
        Private Sub addSCMDataTableRow(ByRef scm_datatable As DataTable, new_scm_tag As scmTag)
            Dim scm_dr As DataRow = scm_datatable.NewRow

            scm_dr("Serial Number") = new_scm_tag.scm_serial_number
            scm_dr("Model Name") = new_scm_tag.scm_model_name
            scm_dr("Model Number") = new_scm_tag.scm_model_number
            scm_dr("Slot") = new_scm_tag.slot
            scm_dr("Linked to EAMs") = new_scm_tag.total_eams_linked
            scm_datatable.Rows.Add(scm_dr)
            scm_datatable.AcceptChanges()


        End Sub

        ''' <summary>
        ''' Slot is added first so the level 2 sort on column 0 orders modules by slot.
        ''' </summary>
        Private Sub buildSCMDataTable(ByRef return_scm_datatable As DataTable)
            return_scm_datatable = New DataTable("SCMs")
            return_scm_datatable.Columns.Add("Slot")
            return_scm_datatable.Columns.Add("Serial Number")
            return_scm_datatable.Columns.Add("Model Name")
            return_scm_datatable.Columns.Add("Model Number")
            return_scm_datatable.Columns.Add("Linked to EAMs")
            return_scm_datatable.AcceptChanges()

        End Sub

        Private Sub buildSegmentConnectionDataTable(ByRef return_segment_datatable As DataTable)
            return_segment_datatable = New DataTable("Segment")
            return_segment_datatable.Columns.Add("Field")
            return_segment_datatable.Columns.Add("Value")
            return_segment_datatable.AcceptChanges()
        End Sub

        ''' <summary>
        ''' Always adds one row, even on failure. Value stays blank when the column is missing, the
        ''' value is empty, or reading Rows(0) throws on an empty table. In yes/no mode, "0" becomes
        ''' No, "1" becomes Yes, and any other value is kept as it is.
        ''' </summary>
        Private Sub addSegmentTableRow(ByRef return_segment_datatable As DataTable, new_field_name As String, incoming_table_column_name As String, incoming_segment_connection_datatable As DataTable, Optional is_yes_no_option As Boolean = False)
            Dim new_dr As DataRow = return_segment_datatable.NewRow()
            new_dr("Field") = new_field_name
            new_dr("Value") = ""
            Try
                If incoming_segment_connection_datatable.Columns.Contains(incoming_table_column_name) Then
                    If Not String.IsNullOrEmpty(incoming_segment_connection_datatable.Rows(0)(incoming_table_column_name).ToString) Then
                        new_dr("Value") = incoming_segment_connection_datatable.Rows(0)(incoming_table_column_name).ToString
                        If is_yes_no_option = True Then
                            Select Case new_dr("Value").ToString
                                Case "0"
                                    new_dr("Value") = "No"
                                Case "1"
                                    new_dr("Value") = "Yes"
                                Case Else

                            End Select
                        End If
                    End If
                End If
            Catch ex As Exception

            End Try

            return_segment_datatable.Rows.Add(new_dr)
            return_segment_datatable.AcceptChanges()

        End Sub

        Private Sub PingEACToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PingEACToolStripMenuItem.Click
            ' Builds a "pingStatus" BOD carrying the active agent's UUID and a JSON message
            ' fragment, then sends its JSON string through AzureBus. The send is not awaited for
            ' any reply here.
            Dim ping_request As New bodInterface("pingStatus", "9.0", "1.0", UI.activeSelection.Agent.agent_uuid, "", "", "", "", "", """message"" : ""ping status""", False)
            AzureBus.SendMessage(ping_request.getJsonString)
        End Sub


#Region " Win Form Designer Updated "
#Disable Warning IDE1006 ' Naming Styles
#Enable Warning IDE1006 ' Naming Styles
#End Region

    End Class
End Namespace
