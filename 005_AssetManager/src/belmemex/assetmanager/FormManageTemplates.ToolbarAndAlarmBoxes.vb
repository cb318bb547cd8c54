' Handles the template manager's toolbar (add, copy, refresh and delete templates), its OK and
' Cancel buttons, and the alert and alarm threshold text boxes. Before any toolbar action runs,
' CheckIfDataChanged flushes pending text box edits through the lost-focus handlers and offers to
' save. A threshold edit goes from the key press or lost-focus handler to upDateOriginalDataSet,
' then UpdateDataRow and CheckMinMax, and ends in AddRows, UpdateRows or DeleteRows on the row
' pair held in the box's UserAATextBoxTag. The selected list view and its key, the three updated
' flags and the _inMinMaxCheck guard are shared by these methods.
Imports System.Linq
Imports System.Drawing

Imports belmemex.util
Imports AssetManager.belmemex
Namespace belmemex.assetmanager
Partial Public Class FormManageTemplates
	Inherits Global.belmemex.util.BelmemexForm

#Region "Toolbar Button Support"

	Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
		' Runs first so unsaved edits are saved or dropped before a dialog opens or the tree is
		' reloaded.
		CheckIfDataChanged()
		Dim keyName As String = e.Button.Text

		If keyName = MultiLang.Translate("Add") Then
			Dim formAdd = New FormAddTemplate

			formAdd.ui = UI
			formAdd.setpdoRef(PdO)
			formAdd.setParentObject(Me)
			formAdd.setAgentID(_agentUUID)
			formAdd.setAgentOrgSite(_agentOrgSite)
			formAdd.setAppMode(UI.getAppMode)
			' The add dialog is preset to the current class and type only when a tree selection
			' exists.
			If _isSelected Then
				formAdd.setActive(_belmemexASClassID, _belmemexASTypeID)
			End If
			formAdd.init()
			formAdd.ShowDialog()
			' The tree is reloaded after the modal dialog closes, whatever the dialog's result.
			loadTreeAssetTypes()
		ElseIf keyName = MultiLang.Translate("Copy") Then
			If _currentlyAASelectedListView Is Nothing Then
				MessageBox.Show(MultiLang.Translate("Please selected a template to copy."), MultiLang.Translate("Invalid Selection"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
				Return
			End If
			Dim FormCopyTemplate As New FormCopyTemplate
			FormCopyTemplate.ui = UI
			FormCopyTemplate.setpdoRef(PdO)
			FormCopyTemplate.setTreeSelectedRow(_treeViewSelectedNodeTag.row)
			FormCopyTemplate.setAgentID(_agentUUID)
			FormCopyTemplate.setAgentOrgSite(_agentOrgSite)
			FormCopyTemplate.setAppMode(UI.getAppMode)
			FormCopyTemplate.init()
			FormCopyTemplate.ShowDialog()
			loadTreeAssetTypes()
		ElseIf keyName = MultiLang.Translate("Refresh") Then
			loadTreeAssetTypes()
		ElseIf keyName = MultiLang.Translate("Delete") Then
			Dim caption As String = MultiLang.Translate("Delete Template")
			Dim UserGlobalID As String
			Dim ds As DataSet
			Dim WithAssets As New Boolean
			Dim result As String
			If _userAADataSet Is Nothing Then
				MessageBox.Show(MultiLang.Translate("Please select a template to remove."), caption, MessageBoxButtons.OK)
				Exit Sub
			End If

			' Chr(34) is a double quote placed on both sides of the name, so a template named Pump
			' A gives: Do you want to delete "Pump A" ?
			result = MultiLang.TranslateFormat("Do you want to delete {0}{1}{0} ?", Chr(34), _userAADataSet.Tables(0).Rows(0).Item("tmp_name"))

			If MessageBox.Show(result, caption, MessageBoxButtons.YesNo) = DialogResult.No Then
				Exit Sub
			End If

			UserGlobalID = _userAADataSet.Tables("q_belmemex_aa_user_by_tmp_id").Rows(0).Item("user_g_aa_id")
			Try
				ds = PdO.getAssetListByUserAAID(UserGlobalID, 0)
			Catch ex As Exception
				MessageBox.Show(MultiLang.Translate("Unable to get list of assets using template from database."), caption, MessageBoxButtons.OK, MessageBoxIcon.Error)
				Exit Sub
			End Try

			' A Nothing result is treated as no assets using the template, so the delete goes
			' ahead.
			If ds Is Nothing Then
				WithAssets = True
			Else
				If ds.Tables("asset").Rows.Count > 0 Then
					Dim form = New FormEditMultipleAssets
					form.ui = UI
					form.pdo = PdO
					' When assets still use the template, FormEditMultipleAssets decides whether
					' the delete may continue, and the alert and alarm settings on those assets'
					' tree nodes are then refreshed.
					WithAssets = form.InitChangeFromUserAA(UserGlobalID, ds, _userAADataSet)
					_assetInterface.UpdateTreeNodeAlertAlarmSettings(ds)
				Else
					WithAssets = True
				End If
			End If

			If WithAssets Then
				Dim success As Boolean
				Try
					' The template is removed by setting rstat_type_code to 0 on its row and
					' passing the whole dataset to removeUserAA; any exception is reported as a
					' failed delete.
					_userAADataSet.Tables("q_belmemex_aa_user_by_tmp_id").Rows(0).Item("rstat_type_code") = 0
					success = PdO.removeUserAA(_userAADataSet)
				Catch ex As Exception
					success = False
				End Try

				If success Then
					loadTreeAssetTypes()
					result = MultiLang.Translate("Delete complete.")
				Else
					result = MultiLang.Translate("Unable to delete.")
				End If
				MessageBox.Show(result, caption, MessageBoxButtons.OK)
			End If

		End If
	End Sub

	Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click
		' The form stays open when applyTheChanges returns False, so a failed save keeps the edits
		' on screen.
		If applyTheChanges() Then
			Me.Close()
		End If
	End Sub

	Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
		Me.Close()
	End Sub


#End Region
	Private Sub ClearTemplateTextBoxes()
		TextBoxCreatedBy.Text = ""
		TextBoxCreatedBy.Tag = Nothing
		TextBoxDateCreated.Text = ""
		TextBoxDateCreated.Tag = Nothing
		TextBoxTemplateName.Text = ""
		TextBoxTemplateName.Tag = Nothing
	End Sub

	Private Sub CheckIfDataChanged()
		Dim result As String
		Dim areYouSure As New Boolean
		Dim txtBoxChecked As New Boolean
		Dim ev As New EventArgs
		' Each Focus call returns True when the control takes input focus; the first box in each
		' chain that does has its lost-focus handler called directly, so its text is written to
		' the data rows before the updated flags are read.
		If TextBoxTemplateName.Focus Then
			TextBoxTemplateName_LostFocus(TextBoxTemplateName, ev)
		ElseIf TextBoxAlertAbove1.Focus Then
			TextBox_LostFocus(TextBoxAlertAbove1, ev)
		ElseIf TextBoxAlertBelow2.Focus Then
			TextBox_LostFocus(TextBoxAlertBelow2, ev)
		ElseIf TextBoxAlertAbovePercent3.Focus Then
			TextBox_LostFocus(TextBoxAlertAbovePercent3, ev)
		ElseIf TextBoxAlertBelowPercent4.Focus Then
			TextBox_LostFocus(TextBoxAlertBelowPercent4, ev)
		ElseIf TextBoxAlarmAbove5.Focus Then
			TextBox_LostFocus(TextBoxAlarmAbove5, ev)
		ElseIf TextBoxAlarmBelow6.Focus Then
			TextBox_LostFocus(TextBoxAlarmBelow6, ev)
		ElseIf TextBoxAlarmAbovePercent7.Focus Then
			TextBox_LostFocus(TextBoxAlarmAbovePercent7, ev)
		ElseIf TextBoxAlarmBelowPercent8.Focus Then
			TextBox_LostFocus(TextBoxAlarmBelowPercent8, ev)
		End If
		If rtbFZCaution.Focus Then
			rtbFZCaution_LostFocus(rtbFZCaution, ev)
		ElseIf rtbFZSevere.Focus Then
			rtbFZSevere_LostFocus(rtbFZSevere, ev)
		ElseIf rtbFZDesc.Focus Then
			rtbFZDesc_LostFocus(rtbFZDesc, ev)
		End If
		If rtbMlocDesc.Focus Then
			rtbMlocDesc_LostFocus(rtbMlocDesc, ev)
		End If
		If _AADataSetUpdated Or _dsFZUpdated Or _dsMlocDescUpdated Then
			areYouSure = True
		End If
		If (areYouSure = True) Then
			result = MultiLang.Translate("Do you want to save changes?")
			If MessageBox.Show(result, MultiLang.Translate("Template Changes"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
				' When the save fails the method returns with the flags still set, so the next
				' check prompts again.
				If Not applyTheChanges() Then
					Exit Sub
				End If
			End If
			' The flags are cleared after No or a completed save, so choosing No drops those edits
			' from later prompts as well.
			_AADataSetUpdated = False
			_dsFZUpdated = False
			_dsMlocDescUpdated = False
		End If
	End Sub

	' =======================================
	' Code for the alert and Alarm setting
	' =======================================
#Region "Alert and Alarm - Stuff"

	Private Sub upDateOriginalDataSet(ByRef CurrentTag As UserAATextBoxTag, Text As String, ByRef CurrentTextBox As TextBox, IsBelowAbove As Boolean)
		' Edits are only written while a list view and a non-empty key are selected;
		' Change_Refresh_Selection clears both, so later lost-focus calls do nothing.
		If _currentlyAASelectedListViewKey Is Nothing Then
			Exit Sub
		End If
		If _currentlyAASelectedListViewKey = "" Then
			Exit Sub
		End If
		If _currentlyAASelectedListView Is Nothing Then
			Exit Sub
		End If

		' Every caller here passes True.
		If IsBelowAbove = True Then
			UpdateDataRow(CurrentTag, Text, CurrentTextBox)
		End If
	End Sub

	Private Sub ClearAATextBoxes()
		' _inTextBoxSetup stays True for the whole clear and is reset at the end.
		_inTextBoxSetup = True

		TextBoxAlertAbove1.Text = ""
		TextBoxAlertBelow2.Text = ""
		TextBoxAlertAbovePercent3.Text = ""
		TextBoxAlertBelowPercent4.Text = ""
		TextBoxAlarmAbove5.Text = ""
		TextBoxAlarmBelow6.Text = ""
		TextBoxAlarmAbovePercent7.Text = ""
		TextBoxAlarmBelowPercent8.Text = ""

		' With the tags set to Nothing the key press handler rejects every key and the lost-focus
		' handler exits, so cleared boxes cannot write to any row.
		TextBoxAlertAbove1.Tag = Nothing
		TextBoxAlertBelow2.Tag = Nothing
		TextBoxAlertAbovePercent3.Tag = Nothing
		TextBoxAlertBelowPercent4.Tag = Nothing
		TextBoxAlarmAbove5.Tag = Nothing
		TextBoxAlarmBelow6.Tag = Nothing
		TextBoxAlarmAbovePercent7.Tag = Nothing
		TextBoxAlarmBelowPercent8.Tag = Nothing

		TextBoxAlertAbove1.Refresh()
		TextBoxAlertBelow2.Refresh()
		TextBoxAlertAbovePercent3.Refresh()
		TextBoxAlertBelowPercent4.Refresh()
		TextBoxAlarmAbove5.Refresh()
		TextBoxAlarmBelow6.Refresh()
		TextBoxAlarmAbovePercent7.Refresh()
		TextBoxAlarmBelowPercent8.Refresh()

		LabelEu1.Text = ""
		LabelEu2.Text = ""
		LabelEu5.Text = ""
		LabelEu6.Text = ""

		_inTextBoxSetup = False
	End Sub

	Private Sub UpdateDataRow(ByRef CurrentTag As UserAATextBoxTag, Text As String, ByRef CurrentTextBox As TextBox)
		Try

			Dim DisplayVal As String = ""

			' An empty box removes the asset's override row if one exists, and does nothing
			' otherwise.
			If Text = "" Then
				If CurrentTag.RowAsset IsNot Nothing Then
					DeleteRows(CurrentTag.RowGlobal("belmemex_mloc_base_type_id"), CurrentTag.RowGlobal("belmemex_as_sect_id"), CurrentTag.RowGlobal("calc_type"), CurrentTag.RowAsset)
				End If
			Else
				' A call that arrives while a range check is running, for example while its
				' message box is open, returns without changes.
				If _inMinMaxCheck Then
					Exit Sub
				End If
				CheckMinMax(DisplayVal, CSng(Text), CurrentTag.RowGlobal)
				CurrentTextBox.Text = DisplayVal
				' An empty DisplayVal here means the value was out of range and the row had no
				' stored value, so any existing override row is removed.
				If DisplayVal <> "" Then
					If CurrentTag.RowAsset Is Nothing Then
						AddRows(CurrentTag.RowGlobal("belmemex_mloc_base_type_id"), CurrentTag.RowGlobal("belmemex_as_sect_id"), CurrentTag.RowGlobal("calc_type"), CurrentTag.RowAsset, DisplayVal)
					Else
						' UpdateRows is skipped when the rounded text equals the stored value, so
						' retyping the same number does not mark the row changed.
						If (CurrentTag.RowAsset("value") <> DisplayVal) Then
							UpdateRows(CurrentTag.RowGlobal("belmemex_mloc_base_type_id"), CurrentTag.RowGlobal("belmemex_as_sect_id"), CurrentTag.RowGlobal("calc_type"), CurrentTag.RowAsset, DisplayVal)
						End If
					End If
				Else
					If CurrentTag.RowAsset IsNot Nothing Then
						DeleteRows(CurrentTag.RowGlobal("belmemex_mloc_base_type_id"), CurrentTag.RowGlobal("belmemex_as_sect_id"), CurrentTag.RowGlobal("calc_type"), CurrentTag.RowAsset)
					End If
				End If
			End If
		Catch ex As Exception

			Throw ex

		End Try
	End Sub

	Private Sub CheckMinMax(ByRef DisplayVal As String, value As Single, Row As DataRow)
		' The flag is cleared in the Finally block, so an error while reading the row cannot leave
		' later checks blocked.
		If _inMinMaxCheck Then
			Exit Sub
		End If

		_inMinMaxCheck = True
		Try
		Dim min As Single = Row("min_value")
		Dim max As Single = Row("max_value")
		Dim decimalPoint As Integer = Row("decimal_point")
		' The value is rounded to the row's decimal_point before comparison: with min 0, max 100
		' and decimal_point 1, 12.345 becomes 12.3 and is accepted as "12.3", while 150 is
		' rejected and the box goes back to the row's stored value, or to empty when it is DBNull.
		value = DecimalFormat(value, decimalPoint)

		If (min > value) Or (max < value) Then
			If Row("value") Is DBNull.Value Then
				DisplayVal = ""
			Else
				DisplayVal = Row("value")
			End If
			MessageBox.Show(MultiLang.TranslateFormat("Value must be between {0} and {1}.", min, max), MultiLang.Translate("Invalid Number"), MessageBoxButtons.OK, MessageBoxIcon.Error)
		Else
			DisplayVal = value
		End If

		Finally
			_inMinMaxCheck = False
		End Try
	End Sub

	''' <summary>
	''' Formats with FormatNumber to the given number of decimals; when that throws, the plain
	''' number is returned as a string instead.
	''' </summary>
	Public Shared Function DecimalFormat(OriginalNum As Single, DecimalPoint As Integer) As String
		Dim Temp As String
		Try
			Temp = FormatNumber(OriginalNum, DecimalPoint)
		Catch ex As Exception
			Temp = OriginalNum
		End Try
		Return Temp
	End Function

	Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs)
		' A box with no tag is not bound to a row, so every key is rejected.
		If sender.tag Is Nothing Then
			e.Handled = True
			Exit Sub
		End If

		' Enter (character 13) commits the text at once instead of waiting for focus to leave.
		If Asc(e.KeyChar) = 13 Then
			upDateOriginalDataSet(sender.tag, sender.text, sender, True)
		Else

			Dim DecimalPoint As Integer
			DecimalPoint = sender.tag.RowGlobal("decimal_point")
			Select Case sender.Name.ToString
				Case "TextBoxAlertAbovePercent3", "TextBoxAlertBelowPercent4", "TextBoxAlarmAbovePercent7", "TextBoxAlarmBelowPercent8"
					' The percent boxes pass 3 and the others pass 5 to the helper; a key is typed
					' only when the helper returns True.
					e.Handled = Not _charting.TextBox_ComboBox_NumbersOnly(sender, e.KeyChar, 3, DecimalPoint, True)
				Case Else
					e.Handled = Not _charting.TextBox_ComboBox_NumbersOnly(sender, e.KeyChar, 5, DecimalPoint, True)
			End Select
		End If

	End Sub

	Private Sub TextBox_LostFocus(sender As Object, e As EventArgs)
		Try
			If sender.tag Is Nothing Then
				Exit Sub
			End If
			upDateOriginalDataSet(sender.tag, sender.text, sender, True)
		Catch ex As Exception
			Throw ex
		End Try
	End Sub

	Private Sub Change_Refresh_Selection()

		' Runs before the clears below, because clearing the tags and the selected key first would
		' drop the focused box's edit without a prompt.
		CheckIfDataChanged()
		ClearTemplateTextBoxes()
		_currentlyAASelectedListView = Nothing
		_currentlyAASelectedListViewKey = ""
		ClearAATextBoxes()
		ClearFZTextBoxes()
		ClearMlocTextBoxes()
		' The tab pages for the previous selection are removed and the second tab control goes
		' back to its first page.
		PanelAATabControl.Controls.Clear()
		TabControl2.SelectedIndex = 0

	End Sub

	Private Sub TabControlMotorSection_SelectedIndexChanged(sender As Object, e As EventArgs)
		Dim tabControlTech As TabControl = Nothing
		Try
			If sender.tabcount < 1 Then
				Exit Sub
			End If

			' Only the first TabControl inside the selected page is used; its selection defaults
			' to the first tab before its handler is called directly.
			For Each c In sender.SelectedTab.Controls
				If TypeOf c Is TabControl Then
					tabControlTech = c
					Exit For
				End If
			Next

			If tabControlTech.SelectedTab Is Nothing Then
				tabControlTech.SelectedIndex = 0
			End If
			TabControlTech_SelectedIndexChanged(tabControlTech, New System.EventArgs)

		Catch ex As Exception
			Throw ex
		End Try
	End Sub

	Private Sub TabControlTech_SelectedIndexChanged(sender As Object, e As EventArgs)
		Dim listView As ListView = Nothing
		Try
			If sender.tabcount < 1 Then
				Exit Sub
			End If


			' The first ListView on the selected page becomes the current selection used by
			' upDateOriginalDataSet and the toolbar's copy check.
			For Each C In sender.SelectedTab.Controls
				If TypeOf C Is ListView Then
					listView = C
					Exit For
				End If
			Next

			listView.Select()
			_currentlyAASelectedListView = listView
			If listView.Items.Count > 0 Then
				SetControlEnabled(True)
				' The first item is selected and its tag key, unit name and section id load the
				' threshold boxes; the key is stored only after loading.
				listView.Items(0).Selected = True

				Dim item As System.Windows.Forms.ListViewItem
				item = _currentlyAASelectedListView.Items(_currentlyAASelectedListView.SelectedIndices(0))

				Dim Tag As MyAAListViewTag = item.Tag

				loadAAMLocTextBoxes(Tag.key, Tag.belmemex_eu_name, Tag.belmemex_as_sect_id)

				_currentlyAASelectedListViewKey = Tag.key
			Else
				' An empty list leaves the boxes disabled and blank, and the key from the previous
				' selection stays set.
				SetControlEnabled(False)

			End If

		Catch ex As Exception
			' Errors are shown with Debug.DisplayError here instead of being passed to the caller.
			Debug.DisplayError(ex, "")

		End Try
	End Sub

	Private Sub SetControlEnabled(setToEnabled As Boolean)
		TextBoxAlertBelow2.Enabled = setToEnabled
		TextBoxAlarmBelow6.Enabled = setToEnabled
		TextBoxAlertAbove1.Enabled = setToEnabled
		TextBoxAlarmAbove5.Enabled = setToEnabled

		TextBoxAlertBelowPercent4.Enabled = setToEnabled
		TextBoxAlarmBelowPercent8.Enabled = setToEnabled
		TextBoxAlertAbovePercent3.Enabled = setToEnabled
		TextBoxAlarmAbovePercent7.Enabled = setToEnabled

		' The eight threshold texts are cleared whether enabling or disabling; the tags are left
		' as they are.
		TextBoxAlertBelow2.Text = ""
		TextBoxAlarmBelow6.Text = ""
		TextBoxAlertAbove1.Text = ""
		TextBoxAlarmAbove5.Text = ""

		TextBoxAlertBelowPercent4.Text = ""
		TextBoxAlarmBelowPercent8.Text = ""
		TextBoxAlertAbovePercent3.Text = ""
		TextBoxAlarmAbovePercent7.Text = ""

		ButtonAssign.Enabled = setToEnabled
	End Sub

#End Region


End Class
End Namespace
