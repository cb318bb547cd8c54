' Resets the test setup of selected model assets from their model, clears the model and
' alarm/alert text boxes, and validates and stores alarm threshold entries. A reset loads one
' asset's template data set as a container, then for each selected asset appends rows copied from
' its model's user test setup and saves three tables. Threshold edits flow from a key press or
' lost focus through upDateOriginalDataSet and UpdateDataRow into CheckMinMax, which rounds and
' range-checks the text before a row is added, updated or deleted. The form-level flags
' _inMinMaxCheck, _inTextBoxSetup and the three data-set-updated flags are shared across these
' steps.
Imports System.Data.SqlClient
Imports System.Windows
Imports belmemex.util
Imports Util.MathUtil
Namespace belmemex.assetmanager
Partial Public Class FormManageModels
    Inherits Global.belmemex.util.BelmemexForm


    ''' <summary>
    ''' Copies the model's user test setup (numeric data, probes, test locations) onto every
    ''' selected asset and saves it, then refreshes the asset list when the Assets tab is showing.
    ''' </summary>
    Private Sub resetAssetTS()
        Try
            If lvAssetList.SelectedItems.Count = 0 Then
                MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Please select a model asset to reset"), Global.belmemex.util.MultiLang.Translate("Asset Selection Error"))
            Else
                Dim bIsChanged As Boolean
                bIsChanged = False
                Dim dsCopy As DataSet
                Dim dsUserTSByModel As DataSet
                Dim drNew As DataRow
                Dim drCopy As DataRow
                dsCopy = New DataSet
                dsUserTSByModel = New DataSet
                Dim assetRow As ListViewItem
                If lvAssetList.SelectedItems.Count > 0 Then

                    ' Only the first selected asset's template is loaded; its tables serve as the
                    ' schema and row container for all selected assets, because new rows are
                    ' created with NewRow on these tables.
                    dsUserTSByModel = PdO.getAssetTemplateByAsset(lvAssetList.SelectedItems(0).Tag.item("asset_UUID").ToString)
                    If dsUserTSByModel.Tables.Contains("asset") Then dsUserTSByModel.Tables.Remove("asset")
                    If dsUserTSByModel.Tables.Contains("asset_num_tmp") Then dsUserTSByModel.Tables.Remove("asset_num_tmp")
                    If dsUserTSByModel.Tables.Contains("asset_chr_tmp") Then dsUserTSByModel.Tables.Remove("asset_chr_tmp")
                    If dsUserTSByModel.Tables.Contains("q_belmemex_aa_asset_tmp") Then dsUserTSByModel.Tables.Remove("q_belmemex_aa_asset_tmp")
                    If dsUserTSByModel.Tables.Contains("asset_on_segment") Then dsUserTSByModel.Tables.Remove("asset_on_segment")
                    If dsUserTSByModel.Tables.Contains("manufacturer") Then dsUserTSByModel.Tables.Remove("manufacturer")
                    If dsUserTSByModel.Tables.Contains("np_value_list") Then dsUserTSByModel.Tables.Remove("np_value_list")
                    If dsUserTSByModel.Tables.Contains("q_belmemex_groups") Then dsUserTSByModel.Tables.Remove("q_belmemex_groups")
                    ' The query tables are renamed to the names that the three updateDB calls
                    ' below copy and send, so later lookups by "ts_asset_num_data", "ts_probe" and
                    ' "ts_test_location" depend on these renames having happened.
                    If dsUserTSByModel.Tables.Contains("q_belmemex_ts_num_data_by_asset") Then dsUserTSByModel.Tables("q_belmemex_ts_num_data_by_asset").TableName = "ts_asset_num_data"
                    If dsUserTSByModel.Tables.Contains("q_belmemex_ts_probe") Then dsUserTSByModel.Tables("q_belmemex_ts_probe").TableName = "ts_probe"
                    If dsUserTSByModel.Tables.Contains("q_belmemex_ts_test_locations_by_asset_id") Then dsUserTSByModel.Tables("q_belmemex_ts_test_locations_by_asset_id").TableName = "ts_test_location"

                    ' Marks the loaded template rows as unchanged so that only rows added in the
                    ' loop count as changes.
                    dsUserTSByModel.AcceptChanges()

                    For Each assetRow In lvAssetList.SelectedItems
                        dsCopy.Clear()
                        dsCopy.AcceptChanges()

                        bIsChanged = True
                        ' The model to copy from is keyed by site, database id and model id taken
                        ' from each asset's Tag, so assets of different models in one selection
                        ' each get their own model's setup.
                        dsCopy = PdO.getUserTSByModel(assetRow.Tag.item("model_db_site"), assetRow.Tag.item("model_db_id"), assetRow.Tag.item("model_id"))
                        ' Each model numeric data row becomes a row for this asset, keeping the
                        ' source's ts_id, value and last-update stamps but the asset's own site
                        ' and UUID.
                        For Each drCopy In dsCopy.Tables("q_belmemex_ts_user_global_num_data_by_model").Rows
                            drNew = dsUserTSByModel.Tables("ts_asset_num_data").NewRow
                            drNew.Item("asset_org_site") = assetRow.Tag.item("asset_org_site")
                            drNew.Item("asset_UUID") = assetRow.Tag.item("asset_UUID").ToString
                            drNew.Item("ts_id") = drCopy.Item("ts_id")
                            drNew.Item("data_value") = drCopy.Item("data_value")
                            drNew.Item("gmt_last_updated") = drCopy.Item("gmt_last_updated")
                            drNew.Item("last_upd_db_site") = drCopy.Item("last_upd_db_site")
                            drNew.Item("last_upd_db_id") = drCopy.Item("last_upd_db_id")
                            drNew.Item("rstat_type_code") = drCopy.Item("rstat_type_code")
                            ' Numeric data rows are always saved as not pending, while probe and
                            ' test location rows below keep the source's lc_IsPending value.
                            drNew.Item("lc_IsPending") = 0
                            dsUserTSByModel.Tables("ts_asset_num_data").Rows.Add(drNew)
                        Next
                        For Each drCopy In dsCopy.Tables("q_belmemex_ts_user_probe_by_model").Rows
                            drNew = dsUserTSByModel.Tables("ts_probe").NewRow
                            ' The probe id is trimmed before it is stored, so padded ids from the
                            ' model query become plain values.
                            drNew.Item("probe_id") = drCopy.Item("probe_id").trim
                            drNew.Item("asset_org_site") = assetRow.Tag.item("asset_org_site")
                            drNew.Item("asset_UUID") = assetRow.Tag.item("asset_UUID").ToString
                            drNew.Item("test_type_id") = drCopy.Item("test_type_id")
                            drNew.Item("belmemex_as_sect_id") = drCopy.Item("belmemex_as_sect_id")
                            drNew.Item("belmemex_tech_class_id") = drCopy.Item("belmemex_tech_class_id")
                            drNew.Item("gmt_last_updated") = drCopy.Item("gmt_last_updated")
                            drNew.Item("last_upd_db_site") = drCopy.Item("last_upd_db_site")
                            drNew.Item("last_upd_db_id") = drCopy.Item("last_upd_db_id")
                            drNew.Item("rstat_type_code") = drCopy.Item("rstat_type_code")
                            drNew.Item("lc_IsPending") = drCopy.Item("lc_IsPending")
                            dsUserTSByModel.Tables("ts_probe").Rows.Add(drNew)
                        Next
                        For Each drCopy In dsCopy.Tables("q_belmemex_ts_user_test_location_by_model").Rows
                            drNew = dsUserTSByModel.Tables("ts_test_location").NewRow
                            drNew.Item("asset_org_site") = assetRow.Tag.item("asset_org_site")
                            drNew.Item("asset_UUID") = assetRow.Tag.item("asset_UUID").ToString
                            drNew.Item("test_type_id") = drCopy.Item("test_type_id")
                            drNew.Item("belmemex_as_sect_id") = drCopy.Item("belmemex_as_sect_id")
                            drNew.Item("belmemex_tech_class_id") = drCopy.Item("belmemex_tech_class_id")
                            drNew.Item("test_loc_item_id") = drCopy.Item("test_loc_item_id")
                            drNew.Item("gmt_last_updated") = drCopy.Item("gmt_last_updated")
                            drNew.Item("last_upd_db_site") = drCopy.Item("last_upd_db_site")
                            drNew.Item("last_upd_db_id") = drCopy.Item("last_upd_db_id")
                            drNew.Item("rstat_type_code") = drCopy.Item("rstat_type_code")
                            drNew.Item("lc_IsPending") = drCopy.Item("lc_IsPending")
                            dsUserTSByModel.Tables("ts_test_location").Rows.Add(drNew)
                        Next

                        ' Each pass sends the rows added for this asset; the saved rows are then
                        ' accepted so that later passes do not send them again.
                        PdO.updateDB("update_ts_asset_num_data", General.copyTableToNewDataset(dsUserTSByModel.Tables("ts_asset_num_data"), "ts_asset_num_data"))
                        PdO.updateDB("update_ts_probe", General.copyTableToNewDataset(dsUserTSByModel.Tables("ts_probe"), "ts_probe"))
                        PdO.updateDB("update_ts_test_location", General.copyTableToNewDataset(dsUserTSByModel.Tables("ts_test_location"), "ts_test_location"))
                        dsUserTSByModel.AcceptChanges()

                    Next
                    ' bIsChanged is set as soon as one selected asset is processed; the list is
                    ' reloaded only when the Assets tab is the selected tab, and focus returns to
                    ' the asset list either way.
                    If bIsChanged Then
                        If TabControl2.SelectedTab.Name = "tpAssets" Then
                            setAssetList("", False)
                        End If
                        lvAssetList.Focus()
                    End If

                    ' Shown once after all selected assets have been saved.
                    MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Test setup has been reset successfully"), Global.belmemex.util.MultiLang.Translate("Reset Test Setup"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            ' Any failure ends the loop with a generic message; tables already sent for earlier
            ' assets in the selection are not rolled back here.
            MessageBox.Show(Global.belmemex.util.MultiLang.Translate("An error occurred while resetting the asset test Setup"), Global.belmemex.util.MultiLang.Translate("Reset Test Setup Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    ''' <summary>
    ''' Empties the model name, creator and creation date boxes and drops the values held in their
    ''' Tags.
    ''' </summary>
    Private Sub ClearModelTextBoxes()
        Me.TextBoxCreatedBy.Text = ""
        Me.TextBoxCreatedBy.Tag = Nothing
        Me.TextBoxDateCreated.Text = ""
        Me.TextBoxDateCreated.Tag = Nothing
        Me.TextBoxModelName.Text = ""
        Me.TextBoxModelName.Tag = Nothing

    End Sub
    ''' <summary>
    ''' Before leaving the current model, pushes any edit still sitting in a text box through its
    ''' LostFocus handler, then asks whether to save if any alarm, FZ or location description data
    ''' was marked updated.
    ''' </summary>
    Private Sub CheckIfDataChanged()


        Dim bHasLocDescChange As Boolean
        bHasLocDescChange = False
        Dim bHasAAChange As Boolean
        bHasAAChange = False
        Dim nextEvent As EventArgs

        nextEvent = New EventArgs
        ' The boxes are tried in order and only the first whose Focus call returns True has its
        ' handler run; the FZ boxes and the location description box are checked as separate
        ' groups.
        If TextBoxModelName.Focus Then
            TextBoxModelName_LostFocus(TextBoxModelName, nextEvent)
        ElseIf TextBoxAlertAbove1.Focus Then
            TextBox_LostFocus(TextBoxAlertAbove1, nextEvent)
        ElseIf TextBoxAlertBelow2.Focus Then
            TextBox_LostFocus(TextBoxAlertBelow2, nextEvent)
        ElseIf TextBoxAlertAbovePercent3.Focus Then
            TextBox_LostFocus(TextBoxAlertAbovePercent3, nextEvent)
        ElseIf TextBoxAlertBelowPercent4.Focus Then
            TextBox_LostFocus(TextBoxAlertBelowPercent4, nextEvent)
        ElseIf TextBoxAlarmAbove5.Focus Then
            TextBox_LostFocus(TextBoxAlarmAbove5, nextEvent)
        ElseIf TextBoxAlarmBelow6.Focus Then
            TextBox_LostFocus(TextBoxAlarmBelow6, nextEvent)
        ElseIf TextBoxAlarmAbovePercent7.Focus Then
            TextBox_LostFocus(TextBoxAlarmAbovePercent7, nextEvent)
        ElseIf TextBoxAlarmBelowPercent8.Focus Then
            TextBox_LostFocus(TextBoxAlarmBelowPercent8, nextEvent)
        End If

        If Me.rtbFZCaution.Focus Then
            rtbFZCaution_LostFocus(rtbFZCaution, nextEvent)
        ElseIf Me.rtbFZSevere.Focus Then
            rtbFZSevere_LostFocus(rtbFZSevere, nextEvent)
        ElseIf Me.rtbFZDesc.Focus Then
            rtbFZDesc_LostFocus(rtbFZDesc, nextEvent)
        End If

        If Me.rtbMlocDesc.Focus Then
            rtbMlocDesc_LostFocus(rtbMlocDesc, nextEvent)
        End If


        ' Any one of the three dirty flags is enough to prompt.
        If _AADataSetUpdated Or _FZDataSetUpdated Or _MlocDescDataSetUpdated Then
            bHasAAChange = True
        End If


        If bHasAAChange Then
            If MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Do you want to save changes?"), Global.belmemex.util.MultiLang.Translate("Model Changes"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = System.Windows.Forms.DialogResult.Yes Then
                Me.applyTheChanges()
            End If
            ' The flags are cleared whether the user answered Yes or No, so declining drops the
            ' pending state and the prompt will not repeat for the same edits.
            _AADataSetUpdated = False
            _FZDataSetUpdated = False

            _MlocDescDataSetUpdated = False

        End If
    End Sub


    ''' <summary>
    ''' Writes a threshold box's text into its data rows, but only when an AA list view and a
    ''' non-empty key are selected; with is_below_above False nothing is written.
    ''' </summary>
    Private Sub upDateOriginalDataSet(ByRef current_aa_tag As UserAATextBoxTag, ByVal text_val As String, ByRef current_text_box As TextBox, ByVal is_below_above As Boolean)
        If _currentlyAASelectedListViewKey Is Nothing Then Return
        If _currentlyAASelectedListViewKey = "" Then Return
        If _currentlyAASelectedListView Is Nothing Then Return
        If is_below_above Then UpdateDataRow(current_aa_tag, text_val, current_text_box)

    End Sub
    ''' <summary>
    ''' Empties the eight threshold boxes and their unit labels and clears their Tags, which makes
    ''' TextBox_KeyPress reject all keys in them until they are set up again.
    ''' </summary>
    Private Sub ClearAATextBoxes()
        ' Raised while the boxes are emptied and lowered at the end, marking these Text changes as
        ' coming from setup rather than from typing.
        _inTextBoxSetup = True

        Me.TextBoxAlertAbove1.Text = ""
        Me.TextBoxAlertBelow2.Text = ""
        Me.TextBoxAlertAbovePercent3.Text = ""
        Me.TextBoxAlertBelowPercent4.Text = ""
        Me.TextBoxAlarmAbove5.Text = ""
        Me.TextBoxAlarmBelow6.Text = ""
        Me.TextBoxAlarmAbovePercent7.Text = ""
        Me.TextBoxAlarmBelowPercent8.Text = ""

        Me.TextBoxAlertAbove1.Tag = Nothing
        Me.TextBoxAlertBelow2.Tag = Nothing
        Me.TextBoxAlertAbovePercent3.Tag = Nothing
        Me.TextBoxAlertBelowPercent4.Tag = Nothing
        Me.TextBoxAlarmAbove5.Tag = Nothing
        Me.TextBoxAlarmBelow6.Tag = Nothing
        Me.TextBoxAlarmAbovePercent7.Tag = Nothing
        Me.TextBoxAlarmBelowPercent8.Tag = Nothing

        Me.TextBoxAlertAbove1.Refresh()
        Me.TextBoxAlertBelow2.Refresh()
        Me.TextBoxAlertAbovePercent3.Refresh()
        Me.TextBoxAlertBelowPercent4.Refresh()
        Me.TextBoxAlarmAbove5.Refresh()
        Me.TextBoxAlarmBelow6.Refresh()
        Me.TextBoxAlarmAbovePercent7.Refresh()
        Me.TextBoxAlarmBelowPercent8.Refresh()

        Me.LabelEu1.Text = ""
        Me.LabelEu2.Text = ""
        Me.LabelEu5.Text = ""
        Me.LabelEu6.Text = ""
        _inTextBoxSetup = False

    End Sub

    ''' <summary>
    ''' Decides between delete, add and update for one threshold: empty text deletes an existing
    ''' asset row, and other text is range-checked first and the checked text is written back into
    ''' the box.
    ''' </summary>
    Private Sub UpdateDataRow(ByRef current_aa_tag As UserAATextBoxTag, ByVal text_val As String, ByRef current_text_box As TextBox)
        Try
            If text_val = "" Then
                If Not current_aa_tag.RowAsset Is Nothing Then
                    DeleteRows(current_aa_tag.RowGlobal("belmemex_mloc_base_type_id"), current_aa_tag.RowGlobal("belmemex_as_sect_id"), current_aa_tag.RowGlobal("calc_type"), current_aa_tag.RowAsset)
                End If
            Else
                ' Skips the write while CheckMinMax is already running, for example when its error
                ' message box moves focus and triggers another LostFocus.
                If _inMinMaxCheck Then Return
                Dim text_val_checked As String
                text_val_checked = ""
                ' CheckMinMax reads limits, decimal places and the fallback value from the global
                ' row, not the asset row.
                CheckMinMax(text_val_checked, text_val, current_aa_tag.RowGlobal)
                current_text_box.Text = text_val_checked
                ' Example: with min 0, max 100 and no stored global value, typing 150 gives an
                ' empty checked text, so the box is cleared and an existing asset row is deleted.
                If text_val_checked <> "" Then
                    If current_aa_tag.RowAsset Is Nothing Then
                        AddRows(current_aa_tag.RowGlobal("belmemex_mloc_base_type_id"), current_aa_tag.RowGlobal("belmemex_as_sect_id"), current_aa_tag.RowGlobal("calc_type"), current_aa_tag.RowAsset, text_val_checked)
                    ElseIf current_aa_tag.RowAsset("value") <> text_val_checked Then
                        UpdateRows(current_aa_tag.RowGlobal("belmemex_mloc_base_type_id"), current_aa_tag.RowGlobal("belmemex_as_sect_id"), current_aa_tag.RowGlobal("calc_type"), current_aa_tag.RowAsset, text_val_checked)
                    End If
                Else
                    If Not current_aa_tag.RowAsset Is Nothing Then
                        DeleteRows(current_aa_tag.RowGlobal("belmemex_mloc_base_type_id"), current_aa_tag.RowGlobal("belmemex_as_sect_id"), current_aa_tag.RowGlobal("calc_type"), current_aa_tag.RowAsset)
                    End If

                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try


    End Sub
    ''' <summary>
    ''' Rounds the value to the row's decimal places and checks it against min_value and max_value;
    ''' out of range restores the global row's value (or an empty string for DBNull) and shows the
    ''' allowed range.
    ''' </summary>
    Private Sub CheckMinMax(ByRef display_val As String, ByVal value As Single, ByVal data_row As DataRow)
        If _inMinMaxCheck Then Return
        Dim min_val As Single
        Dim max_val As Single
        Dim decimal_point As Integer
        min_val = data_row("min_value")
        max_val = data_row("max_value")
        decimal_point = data_row("decimal_point")
        ' The guard is set before rounding and the message box, and cleared afterwards, so a
        ' reentrant call during the dialog returns at once.
        _inMinMaxCheck = True
        ' Example: with decimal_point 2, 3.14159 formats to "3.14" and converts back to 3.14, and
        ' the range test uses that rounded number.
        value = DecimalFormat(value, decimal_point)
        If (min_val > value) Or (max_val < value) Then
            If (data_row("value") Is DBNull.Value) Then
                display_val = ""
            Else
                display_val = data_row("value")
            End If
            MessageBox.Show(Global.belmemex.util.MultiLang.TranslateFormat("Value must be between {0} and {1}", min_val, max_val), Global.belmemex.util.MultiLang.Translate("Invalid Number"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            display_val = value
        End If
        _inMinMaxCheck = False
    End Sub

    ''' <summary>
    ''' Formats the number with the given count of decimal places; if FormatNumber throws, the
    ''' unrounded number is returned as text instead.
    ''' </summary>
    Public Shared Function DecimalFormat(original_num As Single, decimal_point As Integer) As String
        Try
            Return FormatNumber(original_num, decimal_point)
        Catch ex As Exception
            Return original_num
        End Try
    End Function


    ''' <summary>
    ''' Builds a pattern of a point followed by one "#" per decimal place, e.g. 3 gives ".###" and 0
    ''' gives just ".".
    ''' </summary>
    Private Function BuildDecimalFormatString(ByVal decimal_points As Integer) As String
        Dim returnString As String
        returnString = "."


        For I = 1 To decimal_points
            returnString = returnString & "#"
        Next

        Return returnString

    End Function

    ''' <summary>
    ''' Filters typing in the threshold boxes: Enter stores the value, and other keys go through the
    ''' numbers-only check with the global row's decimal places.
    ''' </summary>
    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs)
        Dim passK As Object
        Dim current_aa_tag As UserAATextBoxTag
        Dim decimal_places As Integer
        Dim tempName As String
        Dim textBox As TextBox

        'check to see if this is something that can actually be edited
        If sender.tag Is Nothing Then
            ' A box with no Tag has no data rows behind it, so every key is swallowed.
            e.Handled = True
            Return
        End If
        If Asc(e.KeyChar) = Keys.Enter Then

            current_aa_tag = CType(sender.tag, UserAATextBoxTag)
            textBox = CType(sender, TextBox)
            ' Enter always passes True for is_below_above, so the value goes through UpdateDataRow
            ' at once instead of waiting for the box to lose focus.
            upDateOriginalDataSet(current_aa_tag, sender.text, textBox, True)
            sender = textBox
            ' The tag is put back on the sender after the update, so the same UserAATextBoxTag
            ' stays attached to the box for the next edit.
            sender.tag = current_aa_tag

        Else
            decimal_places = sender.tag.RowGlobal("decimal_point")
            tempName = sender.Name.ToString
            Select Case tempName
                ' The four percent boxes pass 3 to the numbers-only check and all other boxes pass
                ' 5; the key is accepted only when the check returns True.
                Case "TextBoxAlertAbovePercent3", "TextBoxAlertBelowPercent4", "TextBoxAlarmAbovePercent7", "TextBoxAlarmBelowPercent8"
                    passK = _charting.TextBox_ComboBox_NumbersOnly(sender, e.KeyChar, 3, decimal_places, True)
                    e.Handled = Not passK
                Case Else
                    passK = _charting.TextBox_ComboBox_NumbersOnly(sender, e.KeyChar, 5, decimal_places, True)
                    e.Handled = Not passK
            End Select
        End If
    End Sub

End Class
End Namespace
