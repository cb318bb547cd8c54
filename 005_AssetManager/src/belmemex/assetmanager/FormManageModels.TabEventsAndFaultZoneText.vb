' Handles the tab switching, threshold boxes and fault zone text editing of FormManageModels. Tab
' change handlers find the nested tab control or list view on the selected page, and record it in
' _currentlyAASelectedListView and _currentlyAASelectedListViewKey. They then load the first
' item's values into the threshold text boxes. AddRows, DeleteRows and UpdateRows keep the rows of
' _tabsDataSet.Tables(0) in step with template rows from _globalAADataSet, and set
' _AADataSetUpdated. The fault zone part fills three rich text boxes from _dsFZText and writes
' edits back into the tagged rows when a box loses focus, setting _FZDataSetUpdated and
' lc_IsPending.
Imports belmemex.util

Namespace belmemex.assetmanager


    Partial Public Class FormManageModels
        Inherits BelmemexForm

        ''' <summary>
        ''' Has no Handles clause, so it is attached to the threshold boxes elsewhere. Each box's
        ''' Tag holds the key passed to upDateOriginalDataSet, and a box without a tag is ignored.
        ''' Text that parses as a Double, or empty text, is forwarded with the flag True. Other text
        ''' is erased and never stored. For example, "12.5" and "" are saved, while "abc" turns the
        ''' box blank.
        ''' </summary>
        Private Sub TextBox_LostFocus(sender As Object, e As EventArgs)

            ' sender is typed Object, so tag and text are resolved by late binding at run time.
            If sender.tag Is Nothing Then
                Exit Sub
            End If

            Dim test_value As Double

            ' Or is not short-circuiting, so TryParse runs even for empty text. It simply fails
            ' there, and the empty string still passes through the second test.
            If Double.TryParse(sender.text, test_value) Or sender.text = "" Then
                upDateOriginalDataSet(sender.tag, sender.text, sender, True)
            Else
                sender.text = ""
            End If
        End Sub

        ''' <summary>
        ''' Resets every panel when the selection changes. CheckIfDataChanged runs before anything
        ''' is cleared, so whatever it inspects still sees the current boxes and selection.
        ''' </summary>
        Private Sub Change_Refresh_Selection()
            CheckIfDataChanged()

            ClearModelTextBoxes()

            ' Dropping the remembered list view and key keeps later handlers from acting on a list
            ' view that belonged to the previous selection.
            _currentlyAASelectedListView = Nothing
            _currentlyAASelectedListViewKey = ""

            ClearAATextBoxes()
            ClearFZTextBoxes()
            ClearMlocTextBoxes()
            ' Disposing a control removes it from its parent's Controls collection, so the loop
            ' counts down to keep the remaining indices valid.
            For i As Integer = panelNP.Controls.Count - 1 To 0 Step -1
                panelNP.Controls(i).Dispose()
            Next
            panelNP.Controls.Clear()
            PanelAATabControl.Controls.Clear()

            ' Returns the outer tab control to its first page for the new selection.
            Me.TabControl2.SelectedIndex = 0

        End Sub

        ''' <summary>
        ''' Handler for an outer tab control. It finds the first TabControl nested on the selected
        ''' page and gives it a selected page if it has none. It then dispatches on the name of
        ''' TabControl2's selected page, not the sender's. "tpAA" goes to
        ''' TabControlTech_SelectedIndexChanged, "tpTS" goes to
        ''' TabControlTestSetupTech_SelectedIndexChanged, and any other name does nothing.
        ''' </summary>
        Private Sub TabControlTestSetup_SelectedIndexChanged(sender As Object, e As EventArgs)

            ' With no pages there is no SelectedTab to search.
            If sender.tabcount < 1 Then Exit Sub

            Dim t As TabControl = Nothing

            ' Only the first nested TabControl on the page is used.
            For Each c As Control In sender.SelectedTab.Controls
                If TypeOf c Is TabControl Then
                    t = CType(c, TabControl)
                    Exit For
                End If
            Next

            ' Defaults the inner control to its first page so the handlers below always have a
            ' page to search.
            If t.SelectedTab Is Nothing Then t.SelectedIndex = 0

            Select Case Me.TabControl2.SelectedTab.Name
                Case "tpAA"
                    TabControlTech_SelectedIndexChanged(t, New EventArgs())
                    Exit Sub
                Case "tpTS"
                    TabControlTestSetupTech_SelectedIndexChanged(t, New EventArgs())
                    Exit Sub
            End Select

        End Sub


        ''' <summary>
        ''' Finds the first ListView on the selected page, focuses it and records it as the current
        ''' list view. If it has items, the threshold boxes are enabled and the first item is
        ''' selected. Its tag is then handed to loadTSBoxes. An empty list disables and blanks the
        ''' boxes instead.
        ''' </summary>
        Private Sub TabControlTestSetupTech_SelectedIndexChanged _
                (sender As Object, e As EventArgs)

            If sender.tabcount < 1 Then Exit Sub

            Dim tech_list_view As ListView = Nothing
            Dim tech_tab_ctrol = CType(sender, TabControl)

            Dim selected_tab As Integer = (sender.selectedtab.tabindex)

            For Each c As Control In sender.SelectedTab.Controls

                If TypeOf c Is ListView Then
                    tech_list_view = CType(c, ListView)
                    Exit For
                End If
            Next

            tech_list_view.Select()
            _currentlyAASelectedListView = tech_list_view

            If tech_list_view.Items.Count > 0 Then

                ' SetControlEnabled blanks the boxes, so it must run before loadTSBoxes. Calling
                ' it afterwards would wipe the values just loaded.
                SetControlEnabled(True)

                tech_list_view.Items(0).Selected = True

                _currentlyAASelectedListView = tech_list_view


                ' Reads the item back through SelectedIndices. Selecting item 0 just above
                ' guarantees this collection is not empty.
                Dim li As ListViewItem = _currentlyAASelectedListView.Items.Item(_currentlyAASelectedListView.SelectedIndices(0))
                loadTSBoxes(li.Tag)


            Else
                SetControlEnabled(False)
            End If
        End Sub

        ''' <summary>
        ''' Enables or disables the eight alert and alarm boxes (above and below, absolute and
        ''' percent) together with ButtonAssign. Their text is cleared in both cases, so callers
        ''' must load values after calling this.
        ''' </summary>
        Private Sub SetControlEnabled(set_to_enabled As Boolean)

            TextBoxAlertBelow2.Enabled = set_to_enabled
            TextBoxAlarmBelow6.Enabled = set_to_enabled
            TextBoxAlertAbove1.Enabled = set_to_enabled
            TextBoxAlarmAbove5.Enabled = set_to_enabled

            TextBoxAlertBelowPercent4.Enabled = set_to_enabled
            TextBoxAlarmBelowPercent8.Enabled = set_to_enabled
            TextBoxAlertAbovePercent3.Enabled = set_to_enabled
            TextBoxAlarmAbovePercent7.Enabled = set_to_enabled

            ' clear the boxes
            TextBoxAlertBelow2.Text = ""
            TextBoxAlarmBelow6.Text = ""
            TextBoxAlertAbove1.Text = ""
            TextBoxAlarmAbove5.Text = ""

            TextBoxAlertBelowPercent4.Text = ""
            TextBoxAlarmBelowPercent8.Text = ""
            TextBoxAlertAbovePercent3.Text = ""
            TextBoxAlarmAbovePercent7.Text = ""

            ButtonAssign.Enabled = set_to_enabled

        End Sub

        ''' <summary>
        ''' Same nested tab lookup as the test setup handler. The result always goes to
        ''' TabControlTech_SelectedIndexChanged, whatever page is chosen.
        ''' </summary>
        Private Sub TabControlMotorSection_SelectedIndexChanged(sender As Object, e As EventArgs)

            If sender.tabcount < 1 Then Exit Sub

            Dim t As TabControl = Nothing

            For Each c As Control In sender.SelectedTab.Controls
                If TypeOf c Is TabControl Then
                    t = CType(c, TabControl)
                    Exit For
                End If
            Next

            If t.SelectedTab Is Nothing Then t.SelectedIndex = 0

            TabControlTech_SelectedIndexChanged(t, New EventArgs())

        End Sub

        ''' <summary>
        ''' Like TabControlTestSetupTech_SelectedIndexChanged, but the item tag is read as
        ''' MyAAListViewTag. Its key, belmemex_eu_name and belmemex_as_sect_id drive
        ''' loadAAMLocTextBoxes. The key is stored only when the list has items, so an empty list
        ''' leaves the previous key in place.
        ''' </summary>
        Private Sub TabControlTech_SelectedIndexChanged(sender As Object, e As EventArgs)
            If sender.tabcount < 1 Then Exit Sub

            Dim tech_list_view As ListView = Nothing
            Dim tech_tab_ctrol = CType(sender, TabControl)

            Dim selected_tab As Integer = (sender.selectedtab.tabindex)

            For Each c As Control In sender.SelectedTab.Controls

                If TypeOf c Is ListView Then
                    tech_list_view = CType(c, ListView)
                    Exit For
                End If
            Next

            tech_list_view.Select()
            _currentlyAASelectedListView = tech_list_view

            If tech_list_view.Items.Count > 0 Then

                SetControlEnabled(True)

                tech_list_view.Items(0).Selected = True

                _currentlyAASelectedListView = tech_list_view


                Dim li As ListViewItem = _currentlyAASelectedListView.Items.Item(_currentlyAASelectedListView.SelectedIndices(0))

                Dim a_tag As MyAAListViewTag = CType(li.Tag, MyAAListViewTag)

                ' Runs after SetControlEnabled(True) for the same reason as in the test setup
                ' handler: that call would otherwise blank the loaded boxes.
                loadAAMLocTextBoxes(a_tag.key, a_tag.belmemex_eu_name, a_tag.belmemex_as_sect_id)

                _currentlyAASelectedListViewKey = a_tag.key


            Else
                SetControlEnabled(False)
            End If
        End Sub
        ''' <summary>
        ''' Looks up every template row in the global table that matches the base type, section and
        ''' calc type. For each one it appends a row to _tabsDataSet.Tables(0) carrying new_val.
        ''' Template columns calc_type and severity_rank map to calc_type_id and severity_rank_id.
        ''' For example, three matching templates give three new rows with the same value.
        ''' asset_tag_row receives the last row added, or Nothing when no template matches.
        ''' _AADataSetUpdated is set either way.
        ''' </summary>
        Private Sub AddRows(belmemex_mloc_base_type_id As String, belmemex_as_sect_id As String, calc_type As String,
                            ByRef asset_tag_row As DataRow, new_val As String)

            ' The filter is built by concatenation, with each argument inside single quotes as a
            ' string literal.
            Dim candidate_rows As DataRow() =
                    _globalAADataSet.Tables("q_belmemex_aa_mlocs_by_belmemex_global").
                        Select("belmemex_mloc_base_type_id ='" & belmemex_mloc_base_type_id & "' and " _
                               & "belmemex_as_sect_id = '" & belmemex_as_sect_id & "' and " _
                               & "calc_type ='" & calc_type & "'")

            Dim asset_tag_new_row As DataRow = Nothing


            For Each asset_tag_template As DataRow In candidate_rows

                asset_tag_new_row = _tabsDataSet.Tables(0).NewRow

                asset_tag_new_row("belmemex_mloc_id") = asset_tag_template("belmemex_mloc_id")
                asset_tag_new_row("calc_type_id") = asset_tag_template("calc_type")
                asset_tag_new_row("severity_rank_id") = asset_tag_template("severity_rank")
                asset_tag_new_row("belmemex_as_sect_id") = belmemex_as_sect_id
                asset_tag_new_row("value") = new_val
                asset_tag_new_row("rstat_type_code") = asset_tag_template("rstat_type_code")

                _tabsDataSet.Tables(0).Rows.Add(asset_tag_new_row)
            Next

            _AADataSetUpdated = True
            asset_tag_row = asset_tag_new_row

        End Sub

        ''' <summary>
        ''' For each matching template, removes the first row in the tabs table with the same mloc
        ''' id, section and calc type. If duplicates exist, only one is removed per template.
        ''' asset_tag_row always comes back as Nothing, and _AADataSetUpdated is set even when
        ''' nothing was removed.
        ''' </summary>
        Private Sub DeleteRows(belmemex_mloc_base_type_id As String, belmemex_as_sect_id As String, calc_type As String,
                               ByRef asset_tag_row As DataRow)

            Dim candidate_rows As DataRow() =
                    _globalAADataSet.Tables("q_belmemex_aa_mlocs_by_belmemex_global").
                        Select("belmemex_mloc_base_type_id ='" & belmemex_mloc_base_type_id & "' and " _
                               & "belmemex_as_sect_id = '" & belmemex_as_sect_id & "' and " _
                               & "calc_type ='" & calc_type & "'")

            Dim asset_tag_new_row As DataRow = Nothing

            asset_tag_row = Nothing
            For Each asset_tag_template As DataRow In candidate_rows

                ' The count is taken first so the second identical query's (0) index is reached
                ' only when at least one row exists.
                Dim length As Integer = _tabsDataSet.Tables(0).
                                Select("belmemex_mloc_id = '" & asset_tag_template("belmemex_mloc_id") _
                                & "' and belmemex_as_sect_id = '" & belmemex_as_sect_id _
                                & "' and calc_type_id = '" & asset_tag_template("calc_type") & "'").Length

                If length > 0 Then
                    asset_tag_new_row = _tabsDataSet.Tables(0).
                                    Select("belmemex_mloc_id = '" & asset_tag_template("belmemex_mloc_id") _
                                    & "' and belmemex_as_sect_id = '" & belmemex_as_sect_id _
                                    & "' and calc_type_id = '" & asset_tag_template("calc_type") & "'")(0)

                    _tabsDataSet.Tables(0).Rows.Remove(asset_tag_new_row)
                End If

            Next

            _AADataSetUpdated = True

        End Sub
        ''' <summary>
        ''' For each matching template, sets value on the first tabs row with that template's mloc
        ''' id, the section and the calc_type argument. Each template needs such a row, because an
        ''' empty Select result makes the (0) index throw. asset_tag_row receives the last row
        ''' updated, or Nothing when no template matches.
        ''' </summary>
        Private Sub UpdateRows(belmemex_mloc_base_type_id As String, belmemex_as_sect_id As String, calc_type As String,
                               ByRef asset_tag_row As DataRow, new_val As String)

            Dim candidate_rows As DataRow() =
                    _globalAADataSet.Tables("q_belmemex_aa_mlocs_by_belmemex_global").
                        Select("belmemex_mloc_base_type_id ='" & belmemex_mloc_base_type_id & "' and " _
                               & "belmemex_as_sect_id = '" & belmemex_as_sect_id & "' and " _
                               & "calc_type ='" & calc_type & "'")

            Dim asset_tag_new_row As DataRow = Nothing

            For Each asset_tag_template As DataRow In candidate_rows

                asset_tag_new_row = _tabsDataSet.Tables(0).
                                Select("belmemex_mloc_id = '" & asset_tag_template("belmemex_mloc_id") _
                                & "' and belmemex_as_sect_id = '" & belmemex_as_sect_id _
                                & "' and calc_type_id = '" & calc_type & "'")(0)

                asset_tag_new_row("value") = new_val

            Next

            _AADataSetUpdated = True
            asset_tag_row = asset_tag_new_row

        End Sub
        ''' <summary>
        ''' Keeps the first row for each belmemex_as_sect_id in source order. For example, sections
        ''' A, B, A become A, B. The input dataset is not modified.
        ''' </summary>
        Private Function RemoveDuplicateSections _
                (section_asset_type_dataset As DataSet) As DataSet

            Dim section_asset_type_row As DataRow
            Dim new_section_type_rows As DataRow()
            Dim section_id As String

            Dim section_asset_output_dataset As DataSet = New DataSet

            ' Clone copies the table's schema only, so the output starts empty but with the same
            ' columns.
            section_asset_output_dataset.Tables.Add(
                section_asset_type_dataset.Tables("section_by_asset_type").Clone())

            For Each section_asset_type_row In section_asset_type_dataset.Tables("section_by_asset_type").Rows

                section_id = section_asset_type_row("belmemex_as_sect_id")

                ' Searches the rows already copied, so a section id seen earlier is skipped.
                new_section_type_rows = section_asset_output_dataset.Tables("section_by_asset_type") _
                                            .Select("belmemex_as_sect_id = '" & section_id & "'")

                If new_section_type_rows.Length < 1 Then

                    Dim new_row = section_asset_output_dataset.Tables("section_by_asset_type").NewRow()
                    ' new_row comes from the cloned table, so its column layout matches the source
                    ' row.
                    copyDataRow(section_asset_type_row, new_row)
                    section_asset_output_dataset.Tables("section_by_asset_type").Rows.Add(new_row)

                End If

            Next

            Return section_asset_output_dataset

        End Function
        Private Sub copyDataRow _
                (row_to_copy As DataRow, ByRef new_row As DataRow)

            ' Assigning ItemArray copies all column values in one step and requires both rows to
            ' have the same columns.
            new_row.ItemArray = row_to_copy.ItemArray

        End Sub


        ''' <summary>
        ''' Rebuilds lvFZ with one item per fault zone row, each tagged with its id and name. It
        ''' then selects the first item and loads its texts. An empty list leaves the text boxes as
        ''' they were.
        ''' </summary>
        Private Sub LoadFZTextTab()
            Dim li As ListViewItem
            Dim firstLI As ListViewItem = Nothing
            Dim tags As MyFZListViewTag
            Dim row As DataRow
            Dim firstFaultzoneID As String = ""
            Dim firstFlag As Boolean

            lvFZ.Items.Clear()
            firstFlag = False
            For Each row In _dsFZList.Tables("q_belmemex_faultzone_list").Rows

                li = New ListViewItem(row("name").ToString)
                tags = New MyFZListViewTag
                tags.faultzone_id = row("faultzone_id")
                tags.name = row("name")
                li.Tag = tags
                lvFZ.Items.Add(li)
                If Not firstFlag Then
                    firstFlag = True
                    firstLI = li
                    firstFaultzoneID = row("faultzone_id")

                End If

            Next

            ' firstLI is set on the first pass of the loop, so a non-empty list guarantees it is
            ' not Nothing.
            If lvFZ.Items.Count > 0 Then
                firstLI.Selected = True

                loadFZTextBoxes(firstFaultzoneID)
            End If

        End Sub

        ''' <summary>
        ''' Key presses and clicks both go through processFZEvent, so arrow-key navigation also
        ''' loads the texts. KeyUp fires after the selection has moved.
        ''' </summary>
        Private Sub lvFZ_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
            Handles lvFZ.KeyUp

            processFZEvent(sender)

        End Sub
        Private Sub lvFZ_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles lvFZ.Click

            processFZEvent(sender)

        End Sub
        ''' <summary>
        ''' Does nothing when no item is selected, such as after a click on empty space. Otherwise
        ''' it loads the first selected item's fault zone.
        ''' </summary>
        Private Sub processFZEvent(ByVal sender As Object)
            Dim lv As ListView = CType(sender, ListView)
            If lv.SelectedIndices.Count < 1 Then Exit Sub
            Dim li As ListViewItem = lv.Items(lv.SelectedIndices(0))
            Dim tags As MyFZListViewTag = CType(li.Tag, MyFZListViewTag)

            loadFZTextBoxes(tags.faultzone_id)
        End Sub
        ''' <summary>
        ''' Clears the boxes, then fills the caution, severe and description boxes for one fault
        ''' zone. _inTextBoxSetup stays True while this runs and is reset on both exit paths. Each
        ''' box's Tag pairs the data row it edits with a definition row. The LostFocus handlers
        ''' write through the data row, and KeyPress reads the definition's max length.
        ''' </summary>
        Private Sub loadFZTextBoxes(ByVal faultzone_id As String)

            Dim output_rows As DataRow()
            Dim faultzone_text_rec As DataRow()
            Dim faultzone_text_desc As DataRow()
            Dim faultzone_rec_def As DataRow()
            Dim user_txt_tag As New UserNoteRTBTag


            Dim row As DataRow
            ClearFZTextBoxes()

            _inTextBoxSetup = True

            ' faultzone_id is inserted unquoted, so the filter compares it as a number.
            faultzone_text_rec = _dsFZText.Tables("q_user_faultzone_rec") _
                .Select("faultzone_id = " & faultzone_id)

            faultzone_text_desc = _dsFZText.Tables("q_user_faultzone_desc") _
                .Select("faultzone_id = " & faultzone_id)

            ' Both recommendation and description rows are required. If either is missing, all
            ' boxes stay empty and untagged, so KeyPress swallows typing and LostFocus saves
            ' nothing.
            If faultzone_text_rec.Length < 1 Or
                    faultzone_text_desc.Length < 1 Then
                rtbFZCaution.Text = ""
                rtbFZCaution.Tag = Nothing
                _inTextBoxSetup = False
                Exit Sub
            End If

            faultzone_rec_def = _dsFZTextDef.Tables("UserFZRec") _
                .Select("name='recommendation'")

            ' A row ranked 5 fills the caution box and a row ranked 10 fills the severe box. Other
            ' ranks are ignored, and a later row with the same rank overwrites an earlier one.
            For Each row In faultzone_text_rec

                ' A fresh tag for each row keeps the caution and severe boxes from sharing one tag
                ' object.
                user_txt_tag = New UserNoteRTBTag

                If row("severity_rank") = 5 Then

                    rtbFZCaution.Text = row("recommendation")

                    ' Expects at least one 'recommendation' definition row, since (0) is read
                    ' directly.
                    user_txt_tag.defRow = faultzone_rec_def(0)
                    user_txt_tag.dataRow = row
                    rtbFZCaution.Tag = user_txt_tag

                ElseIf row("severity_rank") = 10 Then

                    rtbFZSevere.Text = row("recommendation")
                    user_txt_tag.defRow = faultzone_rec_def(0)
                    user_txt_tag.dataRow = row
                    rtbFZSevere.Tag = user_txt_tag

                End If

            Next

            ' The description box gets its own tag, separate from the one left on the severe box.
            user_txt_tag = New UserNoteRTBTag

            faultzone_rec_def = _dsFZTextDef.Tables("UserFZDesc") _
                .Select("name='description'")

            ' Only the first description row is shown.
            rtbFZDesc.Text = faultzone_text_desc(0)("description")
            user_txt_tag.defRow = faultzone_rec_def(0)
            user_txt_tag.dataRow = faultzone_text_desc(0)
            rtbFZDesc.Tag = user_txt_tag

            _inTextBoxSetup = False

        End Sub

        ''' <summary>
        ''' Besides blanking the text, removing the tags makes the LostFocus handlers skip saving
        ''' and the KeyPress handler swallow input. Refresh repaints each box at once.
        ''' </summary>
        Private Sub ClearFZTextBoxes()
            rtbFZCaution.Text = ""
            rtbFZSevere.Text = ""
            rtbFZDesc.Text = ""
            rtbFZCaution.Tag = Nothing
            rtbFZSevere.Tag = Nothing
            rtbFZDesc.Tag = Nothing

            rtbFZCaution.Refresh()
            rtbFZSevere.Refresh()
            rtbFZDesc.Refresh()


        End Sub

        ''' <summary>
        ''' Writes an edited caution text into the recommendation column of the tagged row, which
        ''' belongs to the loaded dataset. Edit mode marks the row with lc_IsPending 2; any other
        ''' mode sets 0.
        ''' </summary>
        Private Sub rtbFZCaution_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles rtbFZCaution.LostFocus
            Dim new_text As String
            Dim old_text As String
            Dim row As DataRow
            Dim u_rtb_tag As New UserNoteRTBTag
            Dim user_note_rtb As RichTextBox

            If sender.tag Is Nothing Then
                Exit Sub
            End If

            new_text = sender.text
            u_rtb_tag = sender.tag
            row = u_rtb_tag.dataRow

            ' A RichTextBox reports line breaks as LF alone, so CR is stripped from the stored
            ' text before comparing. For example, a stored "a" CR LF "b" matches the box's "a" LF
            ' "b", and no change is recorded.
            old_text = Replace(row("recommendation").ToString, vbCr, "")

            ' An unchanged text returns early, so neither _FZDataSetUpdated nor lc_IsPending is
            ' touched.
            If new_text = old_text Then
                Exit Sub
            End If

            row("recommendation") = new_text

            _FZDataSetUpdated = True

            If (UI.activeSelection.appMode = AppMode.Edit) Then
                row("lc_IsPending") = 2
            Else
                row("lc_IsPending") = 0
            End If

        End Sub

        ''' <summary>
        ''' Same pattern as the caution handler, applied to the description column of the tagged
        ''' description row.
        ''' </summary>
        Private Sub rtbFZDesc_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
           Handles rtbFZDesc.LostFocus
            Dim new_text As String
            Dim old_text As String
            Dim row As DataRow
            Dim user_txt_tag As New UserNoteRTBTag
            Dim user_note_rtb As RichTextBox

            If sender.tag Is Nothing Then
                Exit Sub
            End If

            new_text = sender.text
            user_txt_tag = sender.tag
            row = user_txt_tag.dataRow

            old_text = Replace(row("description").ToString, vbCr, "")

            If new_text = old_text Then
                Exit Sub
            End If

            row("description") = new_text

            _FZDataSetUpdated = True


            If (UI.activeSelection.appMode = AppMode.Edit) Then
                row("lc_IsPending") = 2
            Else
                row("lc_IsPending") = 0
            End If

        End Sub

        ''' <summary>
        ''' Same pattern for the severe box, but the texts are compared after Trim. An edit that
        ''' only adds or removes leading or trailing spaces is not saved.
        ''' </summary>
        Private Sub rtbFZSevere_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles rtbFZSevere.LostFocus
            Dim new_text As String
            Dim old_text As String
            Dim row As DataRow
            Dim user_txt_tag As New UserNoteRTBTag
            Dim user_note_rtb As RichTextBox

            If sender.tag Is Nothing Then
                Exit Sub
            End If

            new_text = sender.text
            user_txt_tag = sender.tag
            row = user_txt_tag.dataRow

            old_text = Replace(row("recommendation").ToString, vbCr, "")

            If new_text.Trim = old_text.Trim Then
                Exit Sub
            End If

            row("recommendation") = new_text

            _FZDataSetUpdated = True

            If (UI.activeSelection.appMode = AppMode.Edit) Then
                row("lc_IsPending") = 2
            Else
                row("lc_IsPending") = 0
            End If

        End Sub
        ''' <summary>
        ''' Caps the caution text at the max value of the tag's definition row. With max 200, once
        ''' 200 characters are present every key except Backspace is swallowed. Without a tag, every
        ''' key is swallowed.
        ''' </summary>
        Private Sub rtbFZCaution_KeyPress(sender As Object, e As KeyPressEventArgs) Handles rtbFZCaution.KeyPress
            Dim chars_allowed As Integer
            Dim user_txt_tag As New UserNoteRTBTag
            Dim define_row As DataRow

            If sender.tag Is Nothing Then
                e.Handled = True 'just eat the entries!
                Exit Sub
            End If

            user_txt_tag = sender.tag

            define_row = user_txt_tag.defRow

            chars_allowed = define_row("max")

            ' Once the limit is reached, eat every key except Backspace
            If sender.Text.Length >= chars_allowed _
                    And Not (e.KeyChar = ChrW(Keys.Back)) Then
                e.Handled = True
            End If

        End Sub

    End Class

End Namespace
