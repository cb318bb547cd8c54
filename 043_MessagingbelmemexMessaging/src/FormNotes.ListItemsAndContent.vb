' Fills the notes form's subject list and its content pane. Two list builders turn query rows into
' ListView rows, one row per DataRow that builds without error. Subitems follow the column names
' in name_array from index 1 on, and each row gets a MsgTagData in its Tag. FillNotesContent can
' read msg_UUID back from the selected row's Tag, load the message through PdO, and fill the text
' box, the agent label and two name/value label pairs. FillEventNotesContent does the same for
' event messages, with only text and agent, and each loop step calls Application.DoEvents so the
' form keeps responding.
Imports System.IO
Imports System.Text
Imports belmemex.util
Partial Public Class FormNotes
    Inherits Global.belmemex.util.BelmemexForm

#Region "TreeView"
    ''' <summary>
    ''' Adds one row per DataRow with a blank first column. A row that throws while its cells are
    ''' built is removed again and the loop goes on. A failure in the outer Try shows a message and
    ''' stops, and the rows added so far stay in the list.
    ''' </summary>
    Private Sub createListViewItems(ByVal notes_datarows() As DataRow, ByVal check_for_blob_data As Boolean, ByRef name_array() As String, ByVal msg_class_id As String, ByVal menu_name As String)
        Dim newItem As ListViewItem
        Dim dataItem As MsgTagData
        Dim msg_UUID As String = ""
        Dim user_tag_ident As String = ""
        Dim item_name As String = ""
        Dim item_val_string As String = ""
        Dim item_val_date As System.DateTime
        Dim blob_key As Integer = 0
        For Each datarow As DataRow In notes_datarows
            Application.DoEvents()
            ' This read sits outside every Try, so a row without user_tag_ident throws out of the
            ' method with no message.
            user_tag_ident = datarow("user_tag_ident")
            ' Errors from the blob lookup are swallowed so the row is still listed. blob_key is
            ' shared by all rows: it starts at 0 before the loop and is not reset here.
            Try
                msg_UUID = datarow("msg_UUID").ToString
                If check_for_blob_data Then
                    PdO.getMsgBlobDataList(msg_UUID, True, blob_key)
                End If
            Catch ex As Exception
            End Try
            Try
                Application.DoEvents()
                ' Sorting is off, so new rows keep the order of notes_datarows. These view
                ' settings are applied again for every row.
                SubjectListView.Sorting = Windows.Forms.SortOrder.None
                SubjectListView.View = View.Details
                SubjectListView.SmallImageList = ImageList1
                Try
                    'add a item to the ListView
                    newItem = New ListViewItem
                    Try
                        ' Image 4 of ImageList1 marks a message that has blob data. Other rows get
                        ' no image.
                        If blob_key > 0 Then
                            newItem = SubjectListView.Items.Add("", 4)
                        Else
                            newItem = SubjectListView.Items.Add("")
                        End If
                    Catch ex1 As Exception
                    End Try

                    ' Starts at 1 because column 0 is the item's own blank text. Example:
                    ' name_array {"Name", "user_tag_ident", "user_name", "gmt_created"} adds three
                    ' subitems in that order.
                    For column As Integer = 1 To name_array.Length - 1
                        'add all subitems to the item (expecpt the first = Name!)

                        item_name = name_array(column)
                        Application.DoEvents()
                        If item_name <> "gmt_created" Then
                            ' user_tag_ident reuses the value read at the top of the loop.
                            ' user_name joins two columns as "last, first". event_type_name swaps
                            ' the literal "[Site Name]" for the active site's name.
                            If item_name = "user_tag_ident" Then
                                newItem.SubItems.Add(user_tag_ident)
                            ElseIf item_name = "user_name" Then
                                newItem.SubItems.Add(datarow("agent_last_name") & ", " & datarow("agent_first_name"))
                            ElseIf item_name = "event_type_name" Then
                                newItem.SubItems.Add(datarow(item_name).ToString.Replace("[Site Name]", UI.activeSelection.site.site_name))
                            Else
                                newItem.SubItems.Add(datarow(item_name))
                            End If
                        Else
                            ' Keeps only the first 19 characters of gmt_created before CDate
                            ' parses them. A shorter value makes Substring throw, and the Catch
                            ' below then removes the row.
                            item_val_string = datarow("gmt_created").Substring(0, 19)
                            'change date to local date
                            If msg_class_id = "" And menu_name = _trashName Then
                                item_val_date = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(CDate(item_val_string))
                            Else
                                item_val_date = BelmemexTimeZoneInformation.convertDateTime(UI.TimeZone.UseLocal, UI.TimeZone.tzName, CDate(item_val_string))
                            End If
                            newItem.SubItems.Add(item_val_date.ToString)
                        End If
                    Next
                    ' The Tag carries the keys that FillNotesContent reads back from the selected
                    ' row. Its gmt_created is the raw trimmed value, not the converted text shown
                    ' in the column.
                    dataItem = New MsgTagData
                    dataItem.msg_UUID = msg_UUID
                    dataItem.msg_class_id = datarow("msg_class_id")
                    dataItem.gmt_created = Trim(datarow("gmt_created"))
                    dataItem.msg_type_id = datarow("msg_type_id")
                    dataItem.asset_org_site = datarow("asset_org_site")
                    dataItem.asset_UUID = datarow("asset_UUID").ToString
                    dataItem.mcegold_msg_type = messageTypes.Diagnostic
                    newItem.Tag = dataItem
                Catch ex As Exception
                    ' Takes the half-built row out, so no row is left with missing cells or no
                    ' Tag.
                    SubjectListView.Items.Remove(newItem)
                    newItem = New ListViewItem
                    newItem.SubItems.Add("")
                End Try
                Application.DoEvents()

            Catch ex As Exception
                ' Ends the whole fill, so later rows are not added.
                MessageBox.Show(MultiLang.Translate("Adding messages to the ListView failed!"))
                Cursor.Current = Cursors.AppStarting
                Exit Sub
            End Try
        Next
    End Sub
    ''' <summary>
    ''' Builds rows the same way for event messages, with no blob lookup and no image. The date
    ''' comes from gmt_event, and the class and type ids in each Tag come from the parameters
    ''' instead of the row.
    ''' </summary>
    Private Sub createEventMessageListViewItems(ByVal notes_datarows() As DataRow, ByRef name_array() As String, ByVal msg_class_id As String, ByVal msg_type_id As String)
        Dim newItem As ListViewItem
        Dim dataItem As MsgTagData
        Dim item_name As String = ""

        Dim item_val_string As String = ""
        Dim item_val_date As System.DateTime
        For Each datarow As DataRow In notes_datarows
            Application.DoEvents()
            Try
                SubjectListView.Sorting = Windows.Forms.SortOrder.None
                SubjectListView.View = View.Details
                SubjectListView.SmallImageList = ImageList1
                Try
                    'add a item to the ListView
                    newItem = New ListViewItem
                    newItem = SubjectListView.Items.Add("")
                    For column As Integer = 1 To name_array.Length - 1
                        Application.DoEvents()
                        'add all subitems to the item (expecpt the first = Name!)
                        item_name = name_array(column)
                        ' In event rows the "gmt_created" column is fed from gmt_event and is
                        ' always converted for display, with no time-zone choice.
                        If item_name = "gmt_created" Then
                            item_val_string = datarow("gmt_event").Substring(0, 19)
                            'change date to local date
                            item_val_date = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(CDate(item_val_string))
                            newItem.SubItems.Add(item_val_date.ToString)
                        ElseIf item_name = "event_type_name" Then
                            Dim tmp As String
                            ' If the active site can't be read, the stored text is kept with its
                            ' placeholder instead of failing the row.
                            Try
                                tmp = datarow(item_name).ToString.Replace("[Site Name]", UI.activeselection.site.site_name)
                            Catch ex As Exception
                                tmp = datarow(item_name).ToString
                            End Try
                            newItem.SubItems.Add(tmp)
                        Else
                            ' A DBNull value adds an empty subitem.
                            If datarow(item_name) IsNot DBNull.Value Then
                                newItem.SubItems.Add(datarow(item_name))
                            Else
                                newItem.SubItems.Add("")
                            End If
                        End If
                        Application.DoEvents()
                    Next
                    dataItem = New MsgTagData
                    ' The id comes from the row's UUID column. The asset fields stay empty, and
                    ' EACEventMessages marks the Tag as an event row.
                    dataItem.msg_UUID = datarow("UUID").ToString
                    dataItem.msg_class_id = msg_class_id
                    dataItem.gmt_created = Trim(datarow("gmt_event"))
                    dataItem.msg_type_id = msg_type_id
                    dataItem.asset_org_site = ""
                    dataItem.asset_UUID = ""
                    dataItem.mcegold_msg_type = messageTypes.EACEventMessages
                    newItem.Tag = dataItem
                Catch ex As Exception
                    SubjectListView.Items.Remove(newItem)
                    newItem = New ListViewItem
                    newItem.SubItems.Add("")
                End Try
            Catch ex As Exception
                MessageBox.Show(MultiLang.Translate("Adding messages to the ListView failed!"))
                Cursor.Current = Cursors.AppStarting
                Exit Sub
            End Try
            Application.DoEvents()
        Next
    End Sub

#End Region
#Region "Message Forms"

    ''' <summary>
    ''' Fills the content field of all Message forms
    ''' </summary>
    Private Function FillNotesContent(Optional ByVal msg_UUID As String = "", Optional ByVal schedule_id As String = "") As DataSet
        ' The wait cursor is reset to AppStarting at the end, also after an error, because the
        ' Catch does not leave the function.
        Cursor.Current = Cursors.WaitCursor

        Dim qds As New DataSet
        Try
            Dim tmp_msg_id As String
            Dim tmp_msg_type_id As String
            ' With no id passed, the first selected row's Tag supplies it. With nothing selected
            ' the index throws, and the failure message is shown.
            If msg_UUID = "" Then
                tmp_msg_id = SubjectListView.SelectedItems(0).Tag.msg_UUID
            Else
                tmp_msg_id = msg_UUID
            End If

            qds = PdO.getMsg(tmp_msg_id)

            ' Only the first row of q_belmemex_msg is used. An empty table means there is nothing
            ' to show.
            If qds.Tables("q_belmemex_msg").Rows.Count > 0 Then
                'Message Table attributes
                Dim tmp_msg_data_row As DataRow = qds.Tables("q_belmemex_msg").Rows(0)
                tmp_msg_type_id = tmp_msg_data_row("msg_type_id")
                rtbMessage.Text = tmp_msg_data_row("data_value")
                lblAgent.Text = tmp_msg_data_row("agent_last_name") & ", " & tmp_msg_data_row("agent_first_name")

                ' tmp_msg_type_id is a string, and each numeric comparison converts it. Type 1
                ' needs characteristic rows with nc type ids 1 and 2; if either is missing, (0)
                ' throws. Types other than 1 and 9 to 11 leave the NC labels as they were.
                If tmp_msg_type_id = 1 Then
                    lblNC1.Text = MultiLang.Translate("Asset Section:")
                    lblNC2.Text = MultiLang.Translate("Test:")
                    Dim nc1_dr As DataRow = qds.Tables("q_belmemex_msg_chr_data").Select("belmemex_msg_nc_type_id = 1")(0)
                    Dim nc2_dr As DataRow = qds.Tables("q_belmemex_msg_chr_data").Select("belmemex_msg_nc_type_id = 2")(0)
                    lblNCData1.Text = GetDynamicDisplay(qds, nc1_dr("belmemex_msg_nc_type_id"), nc1_dr("data_value"), nc1_dr("list_style"))
                    lblNCData2.Text = GetDynamicDisplay(qds, nc2_dr("belmemex_msg_nc_type_id"), nc2_dr("data_value"), nc2_dr("list_style"))
                    lblNCData2.Size = New Size(328, 24)
                    lblNC1.Visible = True
                    lblNC2.Visible = True
                    lblNCData1.Visible = True
                    lblNCData2.Visible = True
                ElseIf tmp_msg_type_id >= 9 And tmp_msg_type_id <= 11 Then
                    'This is an Assessment * 10 = Segment
                    Dim ds As DataSet = PdO.getBelmeMexTestTypesByAssetList(UI.activeselection.asset.asset_org_site, UI.activeselection.asset.asset_UUID)
                    ' Without a schedule_id, the text of the first cell in fpsSchedules' active
                    ' row is used as the schedule id.
                    If schedule_id = "" Then
                        Dim sched_index As Integer = fpsSchedules.ActiveSheet.DataSource.Tables("audits").Columns.IndexOf("as_schedule_id")
                        schedule_id = fpsSchedules.ActiveSheet.Cells(fpsSchedules.ActiveSheet.ActiveRow.Index, 0).Text
                    End If
                    Dim qds1 As New DataSet
                    Dim sch As New DataSet
                    ' Types 9 and 11 load an asset schedule and type 10 a segment schedule. Any
                    ' other value in this range never reaches here.
                    If tmp_msg_type_id = 9 Or tmp_msg_type_id = 11 Then
                        'Assessment
                        qds1 = PdO.getAssetScheduleList(schedule_id)
                    ElseIf tmp_msg_type_id = 10 Then
                        qds1 = PdO.getSegmentScheduleList(schedule_id)
                    End If

                    Dim stream As System.IO.MemoryStream = New System.IO.MemoryStream()
                    Dim BinaryStream As System.IO.BinaryWriter = New System.IO.BinaryWriter(stream)
                    ' schedule_detail is encoded as UTF-8 before ReadXml parses it. Both schedule
                    ' queries are read from the table "q_belmemex_as_schedule".
                    Dim bytes() As Byte = System.Text.Encoding.UTF8.GetBytes(qds1.Tables("q_belmemex_as_schedule").Rows(0).Item("schedule_detail"))
                    stream.Write(bytes, 0, bytes.Length)
                    ' Rewinds after writing, because ReadXml reads from the current position and
                    ' would otherwise start at the end of the stream.
                    stream.Position = 0
                    sch.ReadXml(stream)
                    Dim nc2Array As New ArrayList
                    Dim sectionNC1 As String = ""
                    Dim testNC2 As String = ""

                    For Each row As DataRow In sch.Tables("actions").Rows
                        ' Every action must match a test type by both test_type_id and
                        ' belmemex_tech_class_id. A missing match throws on (0) and the whole fill
                        ' ends in the failure message.
                        Dim dr As DataRow = ds.Tables("q_belmemex_test_type_by_asset_id").Select("test_type_id='" & row("test_type_id") & "' AND belmemex_tech_class_id='" & row("belmemex_tech_class_id") & "'")(0)
                        ' Each section name is kept once, in first-seen order. Test names are
                        ' appended for every action, so repeats stay.
                        If Not nc2Array.Contains(dr("belmemex_as_sect_name")) Then
                            nc2Array.Add(dr("belmemex_as_sect_name"))
                        End If
                        testNC2 &= dr("test_name") & ", "
                    Next
                    For Each sect As String In nc2Array
                        sectionNC1 &= sect & ", "
                    Next
                    ' Trim and then Trim(",") remove the trailing separator. For sections A, A, B
                    ' the loops build "A, B, ", which becomes "A, B," and then "A, B". With no
                    ' actions both strings stay empty.
                    sectionNC1 = sectionNC1.Trim
                    sectionNC1 = sectionNC1.Trim(",")
                    testNC2 = testNC2.Trim
                    testNC2 = testNC2.Trim(",")

                    lblNCData1.Text = sectionNC1
                    lblNCData2.Text = testNC2
                    ' The test label is widened to the parent's width minus lblNC1's width, unlike
                    ' the fixed 328 used for type 1.
                    Dim buf As Integer = lblNCData2.Parent.Size.Width - lblNC1.Width

                    lblNCData2.Size = New Size(buf, 24)
                    lblNC1.Visible = True
                    lblNC2.Visible = True
                    lblNCData1.Visible = True
                    lblNCData2.Visible = True
                End If
                tmp_msg_data_row = Nothing
            Else
                'This may be an event message of type AssetTypeTestDueEvent,AgentScheduleChangeEvent,AssetAlarmEvent,AssetAllClearEvent
                lblAgent.Text = ""
                MessageBox.Show(MultiLang.Translate("No text for message Content."), MultiLang.Translate("Missing Text"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Fill Message Content failed!"), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Cursor.Current = Cursors.AppStarting
        ' The dataset is returned even after an error or an empty result. It is whatever getMsg
        ' returned, or an empty DataSet if that call threw.
        Return qds
    End Function
    ''' <summary>
    ''' Loads one event message and shows its text and agent name. Both controls are cleared first,
    ''' so a DBNull field leaves them empty, and the NC labels are not touched.
    ''' </summary>
    Private Function FillEventNotesContent(ByVal event_msg_UUID As String) As DataSet
        Cursor.Current = Cursors.WaitCursor

        Dim qds As New DataSet
        Try
            ' Only the first row of q_belmemex_event_msg_list is read. If the table is empty, the
            ' agent label is cleared and a notice is shown.
            qds = PdO.getEventMsg(event_msg_UUID)

            If qds.Tables("q_belmemex_event_msg_list").Rows.Count > 0 Then
                lblAgent.Text = ""
                rtbMessage.Text = ""
                Dim tmp_msg_data_row As DataRow = qds.Tables("q_belmemex_event_msg_list").Rows(0)
                If tmp_msg_data_row("data_value") IsNot DBNull.Value Then
                    rtbMessage.Text = tmp_msg_data_row("data_value")
                End If

                If tmp_msg_data_row("agent_name") IsNot DBNull.Value Then
                    lblAgent.Text = tmp_msg_data_row("agent_name")
                End If
                tmp_msg_data_row = Nothing
            Else
                lblAgent.Text = ""
                MessageBox.Show(MultiLang.Translate("No text for message Content."), MultiLang.Translate("Missing Text"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Fill Message Content failed!"), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Cursor.Current = Cursors.AppStarting
        ' As in FillNotesContent, the dataset is returned even after a failure, or as an empty
        ' DataSet if getEventMsg threw.
        Return qds
    End Function
#End Region

End Class
