Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormManageModels
	Inherits BelmemexForm

	'flags to track if we have made changes to the datasets since last save

	''table ptr to the dataset we are populating the dropdowns from

	'info for the currently AA selected list view

	'info for the currently selected TS listview

	Private Sub applyTheChanges()

		Dim success As Boolean
		Dim success_ts As Boolean = True
		Dim success_fz As Boolean
		Dim success_mloc_desc As Boolean

		System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

		' check for changes

		If _tabsDataSet Is Nothing Then
			' Nothing is saved and no message is shown when no model is loaded.
			Exit Sub
		End If

		Try


			If _AADataSetUpdated Then
				'fix table name
				Dim currentTable = _UserAADataSet.Tables(0).TableName
				'store back into the dataset
				_UserAADataSet.Tables(0).Rows(0).Item("data_value") = Global.belmemex.util.General.DataSetToByteArray(_tabsDataSet)
				' editUserAA receives the table under this name, and the original kept in
				' currentTable is put back after the call. An exception from the call skips that
				' restore.
				_UserAADataSet.Tables(0).TableName = "q_belmemex_aa_user_by_tmp_id"

				If MyBase.UI.activeSelection.appMode = AppMode.ep_Def_Table Then
					' The pending value depends on the application mode; 2 in table definition
					' mode, 0 otherwise.
					_UserAADataSet.Tables(0).Rows(0).Item("lc_IsPending") = 2
				Else
					_UserAADataSet.Tables(0).Rows(0).Item("lc_IsPending") = 0
				End If

				'update the users data
				success = PdO.editUserAA(
					_UserAADataSet, MyBase.UI.activeSelection.site.site_code)
				'restore table name
				_UserAADataSet.Tables(0).TableName = currentTable
			End If


			' check for changes
			Dim changesTSDataSet = New System.Data.DataSet

			' GetChanges returns Nothing when no row is Modified; added or deleted rows alone
			' never trigger a save. The whole dataset, not this change set, is passed on.
			changesTSDataSet = _dsTestSetup.GetChanges(System.Data.DataRowState.Modified)

			If Not changesTSDataSet Is Nothing Then

				If _dsTestSetup.Tables.Contains("q_belmemex_ts_user_test_location") Then
					' editUserTS receives the table under its ts_ name, and it is renamed back
					' after the call because the location combo handler looks it up by the
					' q_belmemex_ name.
					_dsTestSetup.Tables("q_belmemex_ts_user_test_location").TableName = "ts_user_test_location"
				End If

				' update the users data
				Try
					success_ts = PdO.editUserTS(
						_dsTestSetup, MyBase.UI.activeSelection.site.site_code)
				Finally
					If _dsTestSetup.Tables.Contains("ts_user_test_location") Then
						_dsTestSetup.Tables("ts_user_test_location").TableName = "q_belmemex_ts_user_test_location"
					End If
				End Try

				' This runs only when editUserTS succeeded, so a failed save is sent again on
				' the next apply.
				If success_ts Then
					_dsTestSetup.AcceptChanges()
				End If

			End If


			' check for changes
			changesTSDataSet = New System.Data.DataSet

			' Unlike _dsTestSetup, this dataset may not exist yet.
			If Not _dsTestSetupForTabs Is Nothing Then

				changesTSDataSet = _dsTestSetupForTabs.GetChanges(System.Data.DataRowState.Modified)

				If Not changesTSDataSet Is Nothing Then

					Dim isGlobal As Boolean = False

					' Only one of the two source names is expected; if both tables are present,
					' the second rename hits a name already in the collection and throws. isGlobal
					' records which name was changed so the restore below puts back the right one.
					If _dsTestSetupForTabs.Tables.Contains("q_belmemex_ts_num_data_by_asset") Then
						isGlobal = True
						_dsTestSetupForTabs.Tables("q_belmemex_ts_num_data_by_asset").TableName = "ts_user_global_num_data"
					End If

					If _dsTestSetupForTabs.Tables.Contains("q_belmemex_ts_user_global_num_data") Then
						_dsTestSetupForTabs.Tables("q_belmemex_ts_user_global_num_data").TableName = "ts_user_global_num_data"
					End If

					If _dsTestSetupForTabs.Tables.Contains("q_belmemex_ts_user_probe") Then
						_dsTestSetupForTabs.Tables("q_belmemex_ts_user_probe").TableName = "ts_user_probe"
					End If

					' update the users data
					success_ts = PdO.editUserTS(
						_dsTestSetupForTabs, MyBase.UI.activeSelection.site.site_code) And success_ts

					If _dsTestSetupForTabs.Tables.Contains("ts_user_global_num_data") Then
						If isGlobal = True Then
							_dsTestSetupForTabs.Tables("ts_user_global_num_data").TableName = "q_belmemex_ts_num_data_by_asset"
						Else
							_dsTestSetupForTabs.Tables("ts_user_global_num_data").TableName = "q_belmemex_ts_user_global_num_data"
						End If
					End If

					If _dsTestSetupForTabs.Tables.Contains("ts_user_probe") Then
						_dsTestSetupForTabs.Tables("ts_user_probe").TableName = "q_belmemex_ts_user_probe"
					End If

					_dsTestSetupForTabs.AcceptChanges()

				End If
			End If
			If _FZDataSetUpdated Then
				'update the users data
				success_fz = PdO.editUserFaultzoneText(_dsFZText, MyBase.UI.activeSelection.site.site_code)
			End If
			If _MlocDescDataSetUpdated Then
				'update the users data
				success_mloc_desc = PdO.editUserMlocBaseTypeDesc(_dsMlocDesc, MyBase.UI.activeSelection.site.site_code)
			End If

			' check for a failure
			If (_AADataSetUpdated And Not success) Or
			   (_TSDataSetUpdated And Not success_ts) Or
			   (_FZDataSetUpdated And Not success_fz) Or
			   (_MlocDescDataSetUpdated And Not success_mloc_desc) Then

				' Addand is read before every part after the first. Failing fault zone and location
				' texts gives "Unable to update Faultzone Text and Measurement Location
				' Descriptions in database."
				Dim Addand = False
				Dim failTxt = MultiLang.Translate("Unable to update ")
				If _AADataSetUpdated And Not success Then
					failTxt = failTxt & MultiLang.Translate("Alarms")
					Addand = True
				End If
				' success_ts is False if any editUserTS call made in this apply failed.
				If _TSDataSetUpdated And Not success_ts Then
					If Addand Then
						failTxt = failTxt & MultiLang.Translate(" and ")
					End If
					failTxt = failTxt & MultiLang.Translate("Test Setup")
					Addand = True
				End If
				If _FZDataSetUpdated And Not success_fz Then
					If Addand Then
						failTxt = failTxt & MultiLang.Translate(" and ")
					End If
					failTxt = failTxt & MultiLang.Translate("Faultzone Text")
					Addand = True
				End If
				If _MlocDescDataSetUpdated And Not success_mloc_desc Then
					If Addand Then
						failTxt = failTxt & MultiLang.Translate(" and ")
					End If
					failTxt = failTxt & MultiLang.Translate("Measurement Location Descriptions")
				End If

				failTxt = failTxt & MultiLang.Translate(" in database.")

				MessageBox.Show(failTxt, _
				   MultiLang.Translate("Manage Models"), _
				   MessageBoxButtons.OK, _
				   MessageBoxIcon.Error)


			Else
				MessageBox.Show(MultiLang.Translate("Changes saved successfully"), _
					   MultiLang.Translate("Manage Models"), _
					   MessageBoxButtons.OK, _
					   MessageBoxIcon.Information)

			End If


		Catch ex As Exception
			Global.belmemex.util.Debug.DisplayError(ex, "Mange Models Apply Changes")
			MessageBox.Show(MultiLang.Translate("Unable to update database"), _
				   MultiLang.Translate("Manage Models"), _
				   MessageBoxButtons.OK, _
				   MessageBoxIcon.Error)
			' Leaving here keeps every dirty flag set, skips the tree name update and leaves the
			' wait cursor showing.
			Exit Sub
		End Try


		' reset dirty flags
		If _AADataSetUpdated And success Then
			' A flag is cleared only when its part saved, so a failed part is sent again next
			' apply. Test setup has no flag here; its pending state is the row states cleared by
			' AcceptChanges.
			_AADataSetUpdated = False
		End If
		If _FZDataSetUpdated And success_fz Then
			_FZDataSetUpdated = False
		End If
		If _MlocDescDataSetUpdated And success_mloc_desc Then
			_MlocDescDataSetUpdated = False
		End If

		Try
			' update tree list name

			With _UserAADataSet.Tables(0).Rows(0)
				' This runs even when no alarm data was saved, and needs row 0 of _UserAADataSet.
				UpdateNameInTreeView(.Item("tmp_name"), .Item("user_g_aa_id"), .Item("by_agent_site"), .Item("by_agent_uuid").ToString, .Item("tmp_id"))

			End With

		Catch ex As Exception
			Global.belmemex.util.Debug.DisplayError(ex, "Mange Models Updating Tree Name")
			MessageBox.Show(MultiLang.Translate("Error updating name on Manage Model tree."), _
			   MultiLang.Translate("Manage Models"), _
			   MessageBoxButtons.OK, _
			   MessageBoxIcon.Error)
		End Try

		System.Windows.Forms.Cursor.Current = Cursors.AppStarting
	End Sub


	Private Sub UpdateNameInTreeView(ByVal new_name As String, ByVal user_g_aa_id As String, ByVal by_agent_site As String, ByVal by_agent_uuid As String, ByVal tmp_id As String)
		Dim currentSelectedNode As TreeNode
		currentSelectedNode = RecursiveNodeFind(TreeViewLeft, user_g_aa_id, by_agent_site, by_agent_uuid, tmp_id)
		' No match leaves both the tree and the rows unchanged. The node text and the row in its
		' tag are set together to stay in step.
		If Not currentSelectedNode Is Nothing Then

			Dim nodeTag As TreeViewTag = CType(currentSelectedNode.Tag, TreeViewTag)

			Dim nextSelectedNodeRow As DataRow = nodeTag.row

			currentSelectedNode.Text = new_name
			nextSelectedNodeRow.Item("tmp_name") = new_name

		End If
	End Sub


	''' <summary>
	''' Depth-first search by the four model keys, first match wins. parent_node is late bound so a
	''' TreeView or a TreeNode can be passed. Nodes of other types are skipped, and any exception
	''' ends the search with Nothing.
	''' </summary>
	Private Function RecursiveNodeFind(ByVal parent_node As Object, ByVal user_g_aa_id As String, ByVal by_agent_site As String, ByVal by_agent_uuid As String, ByVal tmp_id As String) As TreeNode
		Try
			Dim current_node As TreeNode

			Dim currentTag As TreeViewTag
			Dim rowref As DataRow
			Dim find_node As TreeNode = Nothing
			For Each current_node In parent_node.Nodes
				currentTag = CType(current_node.Tag, TreeViewTag)

				If currentTag.type = "model" Then
					rowref = currentTag.row
					' And does not short-circuit, so all four keys are compared even after a
					' mismatch.
					If rowref("user_g_aa_id") = user_g_aa_id And
					   rowref("by_agent_site") = by_agent_site And
					   rowref("by_agent_uuid").ToString = by_agent_uuid And
					   rowref("tmp_id") = tmp_id Then
						find_node = current_node
						Exit For
					End If


				ElseIf currentTag.type = "folder" Then
					find_node = RecursiveNodeFind(current_node, user_g_aa_id, by_agent_site, by_agent_uuid, tmp_id)
					If Not find_node Is Nothing Then
						Exit For
					End If
				End If

			Next

			Return find_node
		Catch ex As Exception
			Return Nothing

		End Try

	End Function


	Private Sub loadMotorSelectionTabs(ByVal current_selected_node_row As DataRow)

		PanelAATabControl.Controls.Clear()
		PanelAATabControl.Visible = False
		_listViewPtrList.Clear()

		_TabControlBoxAA = New TabControl
		_TabControlBoxAA.Alignment = TabAlignment.Left
		_TabControlBoxAA.Dock = DockStyle.Fill

		AddHandler _TabControlBoxAA.SelectedIndexChanged, AddressOf TabControlMotorSection_SelectedIndexChanged

		Dim foundRow As DataRow
		Dim tabpage As TabPage
		Dim techRow As DataRow
		Dim foundTechRows() As DataRow

		' get the sections that match the asset type
		Dim dsBelmeMexSectionsByAsTypeList As DataSet = PdO.getBelmeMexSectionsByAsTypeList(current_selected_node_row("as_db_site").ToString, current_selected_node_row("as_db_id").ToString, current_selected_node_row("as_type_code").ToString)

		' The copy is taken before RemoveDuplicateSections, so the tech lookup runs on the rows as
		' returned while the section tabs come from the reduced set.
		Dim dsBelmeMexSectionsByAsTypeListTech As DataSet = dsBelmeMexSectionsByAsTypeList.Copy

		dsBelmeMexSectionsByAsTypeList = RemoveDuplicateSections(dsBelmeMexSectionsByAsTypeList)

		' Only sections with drive_enabled '0' get a tab, ordered by tech class then section id.
		Dim rowSections() As DataRow = dsBelmeMexSectionsByAsTypeList.Tables("section_by_asset_type").Select("drive_enabled='0'", "belmemex_tech_class_id, belmemex_as_sect_id asc")

		For Each foundRow In rowSections

			Dim tabpageSection As New TabPage(foundRow("belmemex_as_sect_name"))

			Dim tabControl = New TabControl
			tabControl.Alignment = TabAlignment.Top
			tabControl.Dock = DockStyle.Fill

			' now try to get the tech for this section
			foundTechRows = dsBelmeMexSectionsByAsTypeListTech.Tables("section_by_asset_type").Select("belmemex_as_sect_id = " & foundRow("belmemex_as_sect_id"))

			For Each techRow In foundTechRows

				tabpage = New TabPage(techRow("belmemex_class_name"))

				' now we have the section_id and the tech_id, load the datasets into the tab
				loadTabPage(tabpage, foundRow("belmemex_as_sect_id"), techRow("belmemex_tech_class_id"))

				tabControl.Controls.Add(tabpage)
			Next

			tabpageSection.Controls.Add(tabControl)
			_TabControlBoxAA.Controls.Add(tabpageSection)

			AddHandler tabControl.SelectedIndexChanged, AddressOf TabControlTech_SelectedIndexChanged

		Next

		PanelAATabControl.Controls.Add(_TabControlBoxAA)
		PanelAATabControl.Visible = True

		' ok load the first set of data

		If _listViewPtrList.Count = 0 Then Exit Sub
		Dim listViewAARef As ListView = CType(_listViewPtrList.Item(0), ListView)
		listViewAARef.Select()
		If listViewAARef.Items.Count = 0 Then Exit Sub
		listViewAARef.Items(0).Selected = True

		_currentlyAASelectedListView = listViewAARef

		Dim listItem As ListViewItem = listViewAARef.Items(0)
		Dim model_tag As MyAAListViewTag = CType(listItem.Tag, MyAAListViewTag)

		loadAAMLocTextBoxes(model_tag.key, model_tag.belmemex_eu_name, model_tag.belmemex_as_sect_id)
		_currentlyAASelectedListViewKey = model_tag.key

	End Sub


	Private Sub loadTestSetupTabs()

		' first get the TS rows from the dataset
		Dim current_selected_node_row As DataRow = TreeViewLeft.SelectedNode.Tag.row


		' get the techs for for the section_id and asset type

		Dim foundRow As DataRow
		Dim tabpage As TabPage
		Dim techRow As DataRow
		Dim foundTechRows() As DataRow

		' Sections come from the selected tree node, the tech summary from
		' _treeViewSelectedNodeTag; both must refer to the same model.
		PanelTSTabControl.Controls.Clear()
		PanelTSTabControl.Visible = False
		_currentTSArrayList.Clear()

		_TabControlBoxTS = New TabControl
		_TabControlBoxTS.Alignment = TabAlignment.Left
		_TabControlBoxTS.Dock = DockStyle.Fill

		AddHandler _TabControlBoxTS.SelectedIndexChanged, AddressOf TabControlTestSetup_SelectedIndexChanged

		' get the sections that match the asset type
		Dim dsBelmeMexSectionsByAsTypeList As DataSet = PdO.getBelmeMexSectionsByAsTypeList(current_selected_node_row("as_db_site").ToString, current_selected_node_row("as_db_id").ToString, current_selected_node_row("as_type_code").ToString)

		Dim dsBelmeMexSectionsByAsTypeListTech As DataSet = dsBelmeMexSectionsByAsTypeList.Copy

		dsBelmeMexSectionsByAsTypeList = RemoveDuplicateSections(dsBelmeMexSectionsByAsTypeList)

		' down here after we know we have the asset site set it to this set
		' get the tech summary list from my database and fill in the grids
		_dsTechSummary = PdO.getBelmeMexTechSummaryByAssetTypeList(_treeViewSelectedNodeTag.row("as_db_site").ToString, _treeViewSelectedNodeTag.row("as_db_id").ToString, _treeViewSelectedNodeTag.row("as_type_code").ToString, True)

		Dim rowSections() As DataRow = dsBelmeMexSectionsByAsTypeList.Tables("section_by_asset_type").Select("drive_enabled='0'", "belmemex_tech_class_id, belmemex_as_sect_id asc")

		For Each foundRow In rowSections

			Dim tabpageSection As New TabPage(foundRow("belmemex_as_sect_name"))

			Dim tabControl = New TabControl
			tabControl.Alignment = TabAlignment.Top
			tabControl.Dock = DockStyle.Fill

			' now try to get the tech for this section
			foundTechRows = dsBelmeMexSectionsByAsTypeListTech.Tables("section_by_asset_type").Select("belmemex_as_sect_id = " & foundRow("belmemex_as_sect_id"))

			For Each techRow In foundTechRows

				tabpage = New TabPage(techRow("belmemex_class_name"))

				' now we have the section_id and the tech_id, load the datasets into the tab
				loadTSTabPage(tabpage, foundRow("belmemex_as_sect_id"), techRow("belmemex_tech_class_id"))

				tabControl.Controls.Add(tabpage)
			Next

			tabpageSection.Controls.Add(tabControl)
			_TabControlBoxTS.Controls.Add(tabpageSection)

			AddHandler tabControl.SelectedIndexChanged, AddressOf TabControlTestSetupTech_SelectedIndexChanged

		Next

		PanelTSTabControl.Controls.Add(_TabControlBoxTS)
		PanelTSTabControl.Visible = True

		' ok load the first set of data
		If _currentTSArrayList.Count > 0 Then
			Dim listViewTSRef As ListView = CType(_currentTSArrayList.Item(0), ListView)
			listViewTSRef.Select()

			If listViewTSRef.Items.Count > 0 Then
				listViewTSRef.Items(0).Selected = True

				Dim listItem As ListViewItem = listViewTSRef.Items(0)

				Dim tech_tag As belmemexTechSummaryAttribs = CType(listItem.Tag, belmemexTechSummaryAttribs)

				loadTSBoxes(tech_tag)
				listItem.Tag = tech_tag

			End If
		End If

	End Sub

	Private Sub testLocationCB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles testLocationCB.SelectedIndexChanged
		' The lookup finds the table only while it holds its q_belmemex_ name.
		If Not _dsTestSetup.Tables.Item("q_belmemex_ts_user_test_location") Is Nothing Then
			Dim foundRows() As DataRow
			Dim selectRowStr As String
			selectRowStr = "test_type_id = '" & _tsTestTypeID & "' and belmemex_as_sect_id = '" & _tsPDMAASSectId & "'"
			foundRows = _dsTestSetup.Tables.Item("q_belmemex_ts_user_test_location").Select(selectRowStr)
			' SelectedIndex is -1 when the selection is cleared, and no item is read then.
			Dim selectedIndex As Integer = testLocationCB.SelectedIndex
			If selectedIndex < 0 Then Exit Sub
			Dim test_loc_item_id As Integer = testLocationCB.Items.Item(selectedIndex).tag
			If foundRows.Length > 0 Then
				' Only the first matching row takes the new location.
				foundRows(0).Item("test_loc_item_id") = test_loc_item_id
			End If
		End If

	End Sub

End Class
End Namespace
