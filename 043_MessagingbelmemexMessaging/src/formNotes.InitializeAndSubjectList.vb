' Sets up the notes form's message views and fills the subject list for whichever menu entry is
' chosen. forminitialize loads a temporary blob schema into datasets and makes two working copies
' of it. It then builds the menu list, sets the date-range and asset-filter menu defaults, runs
' their handlers and selects the "Asset Diagnostic" entry, passing on that entry's class id, type
' id and menu name. AddSubjectListItems picks a column definition file by message class, rebuilds
' the columns through LoadListViewColumn and hands the resulting field-name order to
' AddtoListView. AddtoListView works out site, channel and asset filters from the active
' selection, fetches asset or event messages, and passes the rows, newest first, to the item
' builders.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.IO
Imports FarPoint.Win.Spread



Partial Public Class FormNotes
	Inherits Global.belmemex.util.BelmemexForm

       Public Sub forminitialize()

           '*************** ADDED IN ERROR FOR 34985 ********
           If Not fpsSchedules Is Nothing Then
               ' The schedules grid may not exist yet when this runs, hence the null check before
               ' hiding it.
               fpsSchedules.Visible = False
           End If


           Cursor.Current = Cursors.WaitCursor


		' Identify the application path
		createBlobDataDirectory()
		' The schema is expected in a "Req" folder beside the assembly.
		Dim schema_name As String = System.IO.Path.Combine(AssemblyLocation, "Req", "msg_blob_temp_data.xsd")
		Try
			TempNotesBlobDataSet.ReadXml(schema_name)
			TempNotesBlobDataSet = Global.belmemex.util.General.ReadFileToDS(schema_name)
		Catch ex As Exception
			' When the schema fails to load, every later step is skipped: menus are not
			' initialised and FormOpen is not set.
			MessageBox.Show(Global.belmemex.util.MultiLang.TranslateFormat("Error with loading: {0}", schema_name))
               Exit Sub
		End Try

		' DataSet.Copy copies both structure and rows, so the two working datasets can change
		' independently of each other and of TempNotesBlobDataSet.
		_blobTempDS = TempNotesBlobDataSet.Copy
		_dataSetForFilesAddedToDir = TempNotesBlobDataSet.Copy
		'======================================
		BuildMenuListView() ' 34985
           FormOpen = True
           Cursor.Current = Cursors.AppStarting
           initToolStripMenu()
		' The menu items are reached by position (the third top-level item and its third drop-down
		' item), so reordering the menu strip changes which item gets disabled.
		Dim messageTSM As ToolStripMenuItem = messageMenuStrip.Items(2)
		messageTSM.DropDownItems(2).Enabled = False
           _last30DaysTSM.Checked = False
           _next30DaysTSM.Checked = True
           _nextSubMenu.Enabled = False
           _showActiveAssetMsgTSM.Checked = False
           _allMessagesTSM.Checked = True

           ' The handler is called directly with no sender so that the asset-filter state set just
           ' above takes effect.
           menu_showActiveAssetMsg(Nothing, New EventArgs)
           ' The 7-day menu item is passed as the sender, so the range that handler applies comes
           ' from that item, not from the 30-day checks above.
           menuShowLastDaysMsg(_last7DaysTSM, New System.EventArgs)
           For Each obj_node As Object In MenuListView.Items
               ' Option Strict Off lets Tag be read late-bound. The match is against translated
               ' text, so the stored menu_name must be translated the same way.
               If obj_node.tag.menu_name = Global.belmemex.util.MultiLang.Translate("Asset Diagnostic") Then
                   obj_node.Selected = True
                   ChangeListMenuListViewSelection(obj_node.Tag.msg_class_id, obj_node.Tag.msg_type_id, obj_node.Tag.menu_name)
                   Exit For
               End If
           Next
           ' Simplified mode forces the asset filter on and locks it. This happens after the
           ' handlers above have already run with the filter unchecked.
           If UI.RunningInSimplified() Then
               _showActiveAssetMsgTSM.Enabled = False
               _showActiveAssetMsgTSM.Checked = True
           End If
       End Sub

       ''' <summary>
       ''' Clears and rebuilds both the columns and the rows of the subject list for one menu entry.
       ''' The list view is suspended while rows are added, and the status bar shows the final item
       ''' count.
       ''' </summary>
       Public Sub AddSubjectListItems(ByVal msg_class_id As String, ByVal msg_type_id As String, ByVal menu_name As String)
           Dim subject_list_def As New DataSet
           Cursor.Current = Cursors.WaitCursor
           Dim name_array() As String
           Dim schema_file_name As String = "MsgListViewSubjectDef.xml"
           ' Class "2" (event messages) uses its own column definition file. Every other class
           ' uses the general one.
           If msg_class_id = "2" Then
               schema_file_name = "EventMsgListViewSubjectDef.xml"
           End If


           Try
               subject_list_def.ReadXml(System.IO.Path.Combine(AssemblyLocation, "Req", schema_file_name))
               Global.belmemex.util.MultiLang.TranslateDataset(subject_list_def)

           Catch ex As Exception
               MessageBox.Show(Global.belmemex.util.MultiLang.TranslateFormat("Error with loading: {0}", System.IO.Path.Combine(AssemblyLocation, "Req", schema_file_name)))
               ' If the definition fails to load, the cursor is restored and the method returns
               ' without touching the existing list.
               Cursor.Current = Cursors.AppStarting
               Exit Sub
           End Try
           ' ListView.Clear removes the columns as well as the items, which LoadListViewColumn
           ' needs because it fills columns from index 0.
           SubjectListView.Clear()
		'======================================================================================
		name_array = LoadListViewColumn(subject_list_def)


           'load listview items
           'append items to current listview items columns
		'======================================================================================
		Try
			SubjectListView.Focus()
               SubjectListView.SuspendLayout()

               ' With sorting off, rows stay in the order AddtoListView supplies them, which is
               ' newest first.
               SubjectListView.Sorting = Windows.Forms.SortOrder.None
			AddtoListView(name_array, msg_class_id, msg_type_id, menu_name)
               SubjectListView.Update()
		Catch ex As Exception
			MessageBox.Show(Global.belmemex.util.MultiLang.Translate("ERROR! AddtoListView has failed to load."))
               Exit Sub
		Finally
			' The Finally block resumes layout even when adding rows fails or the method exits
			' from the Catch.
			SubjectListView.ResumeLayout()
		End Try

		'======================================================================================
		Try
			StatusBar1.Text = Global.belmemex.util.MultiLang.TranslateFormat("Items: {0}", SubjectListView.Items.Count)
		Catch ex As Exception
			' If reading the count throws, a zero count is shown instead.
			StatusBar1.Text = Global.belmemex.util.MultiLang.Translate("Items: 0")
		End Try
           Cursor.Current = Cursors.AppStarting
       End Sub

       ''' <summary>
       ''' Adds one column per row of the "item" table, ordered by its "order" field, using
       ''' display_name as the header and length as the width. It returns the "name" values in the
       ''' same order, so array index i belongs to column i. For example, rows (order 2, "date") and
       ''' (order 1, "subject") give columns subject, date and the array {"subject","date"}.
       ''' </summary>
       Public Function LoadListViewColumn(ByVal column_def_dataset As DataSet) As String()
           Dim subject_row As DataRow()

           Dim column_order_row As DataRow
           Dim header_counter As Integer = 0
           ' Select with an empty filter returns every row, so the array, sized to the row count,
           ' is filled exactly.
           Dim name_array(column_def_dataset.Tables("item").Rows.Count - 1) As String

           subject_row = column_def_dataset.Tables("item").Select("", "order")
           For Each column_order_row In subject_row
               SubjectListView.Columns.Add(New ColumnHeader())
               SubjectListView.Columns(header_counter).Text = column_order_row("display_name")
               SubjectListView.Columns(header_counter).Width = column_order_row("length")
               name_array(header_counter) = column_order_row("name")
               header_counter += 1
           Next column_order_row


           Return name_array
       End Function

       ''' <summary>
       ''' Works out the asset, site and channel filters, then loads either asset messages or event
       ''' messages into the already built columns. An empty class with the compose menu name opens
       ''' composing instead.
       ''' </summary>
       Public Sub AddtoListView(ByRef name_array() As String, ByVal msg_class_id As String, ByVal msg_type_id As String, ByVal menu_name As String)

           Cursor.Current = Cursors.WaitCursor
           Dim site_code As String = ""
           Dim asset_UUID As String = ""

           'establish active selection filtering
           If _showActiveAssetMsgTSM.Checked Then
               If msg_class_id <> "2" Then
                   If UI.activeSelection.nodeType <> "asset" Then
                       Exit Sub
                   End If
               Else
                   If UI.activeSelection.nodeType <> "asset" And UI.activeSelection.nodeType <> "segment" Then
                       Exit Sub
                   End If
               End If
               ' In multi-select mode only the first selected row supplies the site and asset. An
               ' empty selection leaves both blank.
               If UI.activeSelection.isMultiSelectMode Then
                   Dim arySelectedRows() As DataRow

                   arySelectedRows = UI.activeselection.UIMultiSelectionDataSet.tables(0).select
                   If arySelectedRows.Length > 0 Then
                       site_code = arySelectedRows(0).Item("asset_org_site")
                       asset_UUID = arySelectedRows(0).item("asset_UUID").ToString
                   Else
                       site_code = ""
                       asset_UUID = ""
                   End If


               Else
                   site_code = UI.activeSelection.asset.asset_org_site
                   asset_UUID = UI.activeSelection.asset.asset_UUID
               End If

           Else
               site_code = ""
               asset_UUID = ""
           End If
           ' Class "1" and the trash entry (empty class plus _trashName) both load through
           ' getAssetMsgList.
           If msg_class_id = "1".ToString Or (msg_class_id = "" And menu_name = _trashName) Then

               Dim chanid As String = ""
               'get list of messages for current asset selection
               Try
                   If _showActiveAssetMsgTSM.Checked Then
                       Dim currentNodeType As String = UI.activeselection.nodetype.ToString()
                       ' Node types other than asset, segment and site leave chanid blank.
                       Select Case currentNodeType
                           Case "asset"
                               chanid = UI.activeselection.asset.asset_segmentsite
                           Case "segment"
                               chanid = UI.activeselection.segment.segment_site
                           Case "site"
                               chanid = UI.activeselection.site.site_code
                       End Select
                   End If

                   If msg_class_id = "" And menu_name = _trashName Then
                       ' Trash passes 3 as the ninth argument, with no type id or start date.
                       _notesListDS = PdO.getAssetMsgList(site_code, chanid, asset_UUID, , , , , , 3)
                   Else
                       ' A _lastDaysToShow of zero means no start date. For example, 7 gives the
                       ' current time minus seven days, converted to the standard format before it
                       ' is passed.
                       If _lastDaysToShow = 0 Then
                           _notesListDS = PdO.getAssetMsgList(site_code, chanid, asset_UUID, msg_type_id)
                       Else
                           Dim startDate As String = CStr(DateTime.Now.AddDays(-1 * _lastDaysToShow))
                           startDate = Global.belmemex.util.General.convertTestDateTimeStandardFormat(startDate)
                           _notesListDS = PdO.getAssetMsgList(site_code, chanid, asset_UUID, msg_type_id, , , startDate)
                       End If
                   End If
               Catch ex As Exception
                   MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Could not gather messages"), Global.belmemex.util.MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                   Debug.DisplayError(ex, "ERROR - getAssetMsgList")
                   ' On failure the error is shown and logged, and no rows are added.
                   Exit Sub
               End Try


               'change welcome message out to show messages for asset
               createListViewItems(_notesListDS.Tables("q_belmemex_asset_msg_list").Select("", "gmt_created desc"), True, name_array, msg_class_id, menu_name)
           ElseIf msg_class_id = "2" Then 'asset event message selected
               'load list view with data
               Dim site_uuid As String = ""
               Dim chanid As String = ""
               Dim startDate As String = ""
               Dim start_tstamp As String = ""
               ' The site UUID is only sent for event type "12".
               If msg_type_id = "12" Then
                   site_uuid = UI.activeselection.site.site_uuid
               End If
               If _showActiveAssetMsgTSM.Checked Then
                   If UI.activeSelection.nodeType = "segment" Then
                       ' For events, chanid holds the segment UUID rather than the site value used
                       ' for asset messages.
                       chanid = UI.activeSelection.segment.segment_uuid
                   ElseIf UI.activeSelection.nodeType = "asset" Then
                       asset_UUID = UI.activeSelection.asset.asset_UUID
                       Dim assetTypeDS As New DataSet

                       assetTypeDS = PdO.getAssetOnSegmentTableList("", "", asset_UUID)
                       ' Uses the segment of the first row returned for the asset, when there is one.
                       If assetTypeDS.Tables(0).Rows.Count > 0 Then
                           chanid = assetTypeDS.Tables(0).Rows(0).Item("segment_uuid").ToString
                       End If
                   End If

                   ' The filter is on but neither an asset nor a segment could be resolved, so
                   ' nothing is loaded.
                   If asset_UUID = "" And chanid = "" Then
                       Exit Sub
                   End If
               Else
                   ' With the filter off, a selected segment still loads no event rows.
                   If UI.activeSelection.nodeType = "segment" Then
                       Exit Sub
                   End If
               End If

               If Not _lastDaysToShow = 0 Then
                   startDate = CStr(DateTime.Now.AddDays(-1 * _lastDaysToShow))
                   startDate = Global.belmemex.util.General.convertTestDateTimeStandardFormat(startDate)
               End If
               ' start_tstamp is always empty here. startDate stays empty when no day range is
               ' set.
               _notesListDS = PdO.getEventMsgListWithNoData(, , site_uuid, asset_UUID, chanid, start_tstamp, "", "", "", startDate)
               createEventMessageListViewItems(_notesListDS.Tables("q_belmemex_event_msg_list").Select("", "gmt_event desc"), name_array, msg_class_id, msg_type_id)
           ElseIf msg_class_id = "" And menu_name = _composeName Then
               composeMsg()
           End If
           Cursor.Current = Cursors.AppStarting

       End Sub
   End Class
