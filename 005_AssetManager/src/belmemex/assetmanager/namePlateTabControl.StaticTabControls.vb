' Builds and manages the static name-plate controls of the asset tab control: labels, text boxes,
' a date picker and a manufacturer combo box are placed at given positions, and each is tagged
' with a NamePlateTag that points at the data row and field it edits. The value helpers read the
' first row of the "asset", "drive_on_asset" and "asset_on_segment" tables in _assetDS and return
' an empty string on any failure. While controls are built, drive-dependent ones are registered in
' _cbEnabledOnCheckList or _cbEnabledOnUnCheckList. The drive check box later enables one list and
' disables the other, clearing the side being disabled. The tooltip on the "asset_org_site" box
' reads _segmentSite and _segmentUUID, so SetSegmentSiteAndID should run first. For a non-pending
' asset in search mode, the date and manufacturer editors are swapped for read-only text boxes.
Imports System.ComponentModel
Imports AssetManager.belmemex.util
Imports AssetManager.belmemex.assetmanager.General
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.CellType
Imports belmemex.bll.extensions
Imports belmemex.util

Namespace belmemex.assetmanager
    Partial Public Class NamePlateTabControl
        Inherits TabControl

        ''' <summary>
        ''' Relies on late binding: sender is treated as the drive check box, and its checked value
        ''' is passed on unchanged.
        ''' </summary>
        Private Sub driveCB_CheckedChanged(sender As Object, e As EventArgs)
            enableDisableFieldsBasedOnDrive(sender.checked)
        End Sub

        ''' <summary>
        ''' Controls in _cbEnabledOnCheckList follow the check state, while those in
        ''' _cbEnabledOnUnCheckList take the opposite state. Whichever list ends up disabled has its
        ''' text boxes emptied and its combo boxes reset to the first item, so values for fields
        ''' that no longer apply are dropped.
        ''' </summary>
        Private Sub enableDisableFieldsBasedOnDrive(drive_check_value As Boolean)
            Dim i As Object
            For Each i In _cbEnabledOnCheckList
                ' Each control has its own Try, so one control lacking a late-bound member such as
                ' text, selectedindex or enabled is skipped without stopping the loop.
                Try
                    If Not drive_check_value Then
                        If TypeOf (i) Is TextBox Then
                            i.text = ""
                        ElseIf TypeOf (i) Is ComboBox Then
                            ' On a combo box with no items, index 0 throws, and the empty Catch
                            ' leaves that control as it was.
                            i.selectedindex = 0
                        End If
                    End If
                    i.enabled = drive_check_value
                Catch ex As Exception

                End Try
            Next

            For Each i In _cbEnabledOnUnCheckList
                Try
                    i.enabled = Not drive_check_value
                    If drive_check_value Then
                        If TypeOf (i) Is TextBox Then
                            i.text = ""
                        ElseIf TypeOf (i) Is ComboBox Then
                            i.selectedindex = 0
                        End If
                    End If
                Catch ex As Exception

                End Try
            Next

            ' Required flags depend on the new enabled states, so this runs only after both lists
            ' are updated.
            setDriveTabControlsRequired()
            ' Any toggle counts as an edit, even if no field value actually changed.
            _dataChanged = True
        End Sub

        ''' <summary>
        ''' Brings the fields in line with the current _driverCB state without a click. Unlike the
        ''' handler, it only clears check-list controls when the box is unchecked and leaves their
        ''' Enabled alone; it sets Enabled only on the uncheck list. It then empties drive_on_asset
        ''' when unchecked, or links a remaining drive row to this asset.
        ''' </summary>
        Private Sub setDriveOnAssetFields()
            If _driverCB IsNot Nothing Then
                Dim i As Object
                For Each i In _cbEnabledOnCheckList
                    Try
                        If Not _driverCB.Checked Then
                            If TypeOf (i) Is TextBox Then
                                i.text = ""
                            ElseIf TypeOf (i) Is ComboBox Then
                                i.selectedindex = 0
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                Next

                For Each i In _cbEnabledOnUnCheckList
                    Try
                        i.enabled = Not _driverCB.Checked
                    Catch ex As Exception

                    End Try
                Next

                Try
                    If Not _driverCB.Checked Then
                        If _assetDS IsNot Nothing Then
                            If _assetDS.Tables.Contains("drive_on_asset") Then
                                _assetDS.Tables("drive_on_asset").Rows.Clear()
                            End If
                        End If
                    End If

                    ' Writing _assetUUIDVal into the remaining row ties the drive record to the
                    ' current asset. If the table or _assetDS is absent, the exception ends the
                    ' method through the Catch.
                    If _assetDS.Tables("drive_on_asset").Rows.Count > 0 Then
                        _assetDS.Tables("drive_on_asset").Rows(0)("asset_UUID") = _assetUUIDVal
                    End If
                Catch ex As Exception

                End Try
            End If
        End Sub

        ''' <summary>
        ''' Any failure yields "": a missing table, no rows, an unknown column or a value that
        ''' cannot convert to String.
        ''' </summary>
        Private Function GetAssetFieldValue(field_name As String) As String
            Try
                Return CType(_assetDS.Tables("asset").Select()(0)(field_name), String)
            Catch e As Exception
                Return ""
            End Try
        End Function

        Private Function GetDriveOnAssetFieldValue(field_name As String) As String
            Dim retval As String = ""
            Try
                ' A DBNull value converts to "" through ToString, so null fields return "" through
                ' this check rather than through the Catch.
                If Not String.IsNullOrEmpty(_assetDS.Tables("drive_on_asset").Select()(0)(field_name).ToString) Then
                    retval = CType(_assetDS.Tables("drive_on_asset").Select()(0)(field_name), String)
                End If
            Catch e As Exception
                retval = ""
            End Try
            Return retval
        End Function

        ''' <summary>
        ''' Keeps the first 19 characters of the stored value. A 25-character value is cut to 19,
        ''' while a value shorter than 19 makes Substring throw and returns "".
        ''' </summary>
        Private Function GetGMTAssetFieldValue(field_name As String) As String
            Try
                Return CType(_assetDS.Tables("asset").Select()(0)(field_name).Substring(0, 19), String)
            Catch e As Exception
                Return ""
            End Try
        End Function
        ''' <summary>
        ''' Formats the first asset_on_segment row's display_gmt_installed with the user's
        ''' DateTimeFormat, returning "" on any failure.
        ''' </summary>
        Private Function GetDateInstalled() As String
            Try
                Dim dateString As String = _assetDS.Tables("asset_on_segment").Rows(0)("display_gmt_installed")
                Return BelmemexTimeZoneInformation.FormatDisplayDateTime(dateString, _ui.DateTimeFormat)
            Catch e As Exception
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' With a segment uuid, the name comes from getSegment. Otherwise the site list is filtered
        ''' on site_code, and user_tag_ident of the first match is returned; no match throws at
        ''' index 0 and gives "".
        ''' </summary>
        Private Function GetSegmentName(segment_site As String, Optional segment_uuid As String = "") As String
            Try
                Dim ds As DataSet
                If segment_uuid <> "" Then
                    ds = _pdo.getSegment(segment_uuid)
                    Return CType(ds.Tables("segment").Rows(0)("name"), String)
                Else
                    ds = _pdo.getSitesList(segment_site)
                    ' Doubling single quotes keeps a site code that contains ' a valid literal
                    ' inside the Select filter.
                    Return CType(ds.Tables("site").Select("site_code ='" & segment_site.Replace("'", "''") & "'")(0)("user_tag_ident"), String)
                End If
            Catch e As Exception
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' Has no Try, so a missing asset_on_segment table or row raises to the caller. The uuid
        ''' goes through ToString, so a DBNull uuid becomes "".
        ''' </summary>
        Private Sub SetSegmentSiteAndID()
            _segmentSite = CType(_assetDS.Tables("asset_on_segment").Rows(0)("segment_site"), String)
            _segmentUUID = _assetDS.Tables("asset_on_segment").Rows(0)("segment_uuid").ToString()
        End Sub

        Private Sub addControlsToStaticTabs(ByRef tab_page As TabPage, is_updateable As String, is_required As String, asset_field_name As String _
        , text_label_value As String, text_box_value As String, row_position As Integer, group_id As String, ordering_seq As String _
        , record_name As String, Optional text_box_tag_datarow As DataRow = Nothing, Optional is_drive_dependent As Boolean = False _
        , Optional state_of_cb_that_enables_control As Integer = 1, Optional is_textbox_type_character As Boolean = True _
        , Optional parent_control_name As String = "", Optional measuring_unit As String = "")


            Dim parent_ctrl As Control = Nothing
            Dim x_pos_label As Integer = 30
            Dim x_pos_txtBox As Integer = 30
            ' With a parent name, the pair goes inside that container instead of the tab page. The
            ' container grows 40 px, and the row is recomputed as 30 plus 30 per Label already
            ' inside it; two labels give row 90. Unit labels are Labels too and add to the count.
            ' If no control has that name, the caller's row_position stands.
            If parent_control_name <> "" Then
                For Each c As Control In tab_page.Controls
                    If c.Name = parent_control_name Then
                        parent_ctrl = c
                        parent_ctrl.Height += 40
                        x_pos_label = 10
                        x_pos_txtBox = 20
                        Dim count = 30
                        For Each c1 As Control In parent_ctrl.Controls
                            If c1.GetType Is GetType(Label) Then
                                count += 30

                            End If
                        Next
                        row_position = count
                        Exit For
                    End If
                Next
            End If
            Dim lbl As New Label
            lbl.Text = text_label_value
            lbl.Location = New Point(10, row_position)
            lbl.Size = New Size(165, 16)

            lbl.AutoSize = True

            Dim txtBox As New TextBox
            ' The gap after the label is 30 px on the tab page and 20 px inside a parent
            ' container.
            txtBox.Location = New Point(lbl.Right + x_pos_txtBox, row_position)
            txtBox.Text = text_box_value.Trim
            txtBox.Size = New Size(165, 16)
            If record_name = "asset_org_site" Then
                Dim tt As New ToolTip
                ' The tooltip shows the display path including the segment; 32767 ms is the
                ' largest AutoPopDelay, so it stays up about 32 seconds.
                tt.SetToolTip(txtBox, Global.belmemex.util.General.GetDisplayPathIncludingSegment(_pdo, _segmentSite, _segmentUUID, ""))
                tt.AutoPopDelay = 32767
            End If
            If record_name = "user_tag_ident" Then
                ' Setting an error text makes the provider show its icon beside the user tag box,
                ' listing the characters that are not allowed.
                TxtBoxProvider.SetError(txtBox, MultiLang.Translate("Invalid characters: ' "" < > | "))
            End If


            ' Tag is typed Object, so NamePlateTag members row, field, required and updateable are
            ' set through late binding.
            txtBox.Tag = New NamePlateTag

            ' Without a data row the tag has no row or field, and the asset edit handlers below
            ' are not attached, so the box only displays its text.
            If text_box_tag_datarow IsNot Nothing Then
                txtBox.Tag.row = text_box_tag_datarow
                txtBox.Tag.field = record_name
            End If

            ' The match ignores case ("True", "TRUE"); any other string, including "", means not
            ' required.
            If is_required.ToLower = "true" Then
                txtBox.Tag.required = True
            Else
                txtBox.Tag.required = False
            End If

            If is_updateable.ToLower = "true" Then
                If is_required.ToLower = "true" Then
                    ' Salmon marks only fields that are both required and editable; read-only
                    ' required fields keep the default color.
                    txtBox.BackColor = Color.Salmon
                End If
                txtBox.Tag.updateable = True
            Else
                txtBox.ReadOnly = True
                txtBox.Tag.updateable = False
                txtBox.TabStop = False
            End If

            ' Numeric fields get extra handlers. When a data row is also given, KeyUp and KeyPress
            ' run the numeric handlers before the asset handlers, since events fire in
            ' subscription order.
            If is_textbox_type_character Then
            Else
                AddHandler txtBox.KeyPress, AddressOf staticTextBoxNumData_KeyPress
                AddHandler txtBox.LostFocus, AddressOf staticTextBoxNumData_LostFocus
                AddHandler txtBox.KeyUp, AddressOf staticTextBoxNumData_KeyUp
            End If

            If parent_ctrl Is Nothing Then
                tab_page.Controls.Add(lbl)
            Else
                parent_ctrl.Controls.Add(lbl)
            End If

            If text_box_tag_datarow IsNot Nothing Then
                AddHandler txtBox.KeyUp, AddressOf TextBoxAsset_KeyUp
                AddHandler txtBox.KeyPress, AddressOf TextBoxAsset_KeyPress
            End If

            ' When the asset type offers a drive option, controls that need a checked drive start
            ' disabled until the box is checked.
            addControlsToDriveDependentComboBox(is_drive_dependent, state_of_cb_that_enables_control, txtBox, _belmemexAssetTypeHasDriveOption)

            If parent_ctrl Is Nothing Then
                tab_page.Controls.Add(txtBox)
            Else
                parent_ctrl.Controls.Add(txtBox)
            End If

            ' The unit label sits 5 px right of the text box on the same row, in the same
            ' container.
            If measuring_unit <> "" Then
                Dim u_lbl As New Label
                u_lbl.Location = New Point(txtBox.Right + 5, row_position)
                u_lbl.Size = New Size(150, 16)
                u_lbl.Text = measuring_unit

                If parent_ctrl Is Nothing Then
                    tab_page.Controls.Add(u_lbl)
                Else
                    parent_ctrl.Controls.Add(u_lbl)
                End If
            End If
        End Sub

        ''' <summary>
        ''' State 0 puts the control in the list enabled when the drive box is unchecked, and any
        ''' other value puts it in the checked list. Only checked-list controls can start disabled.
        ''' </summary>
        Private Sub addControlsToDriveDependentComboBox(is_drive_dependent As Boolean, state_of_cb_that_enables_control As Integer, ByRef control_object As Object, is_drive_optional_on_asset As Boolean)
            If is_drive_dependent Then
                If state_of_cb_that_enables_control = 0 Then
                    _cbEnabledOnUnCheckList.Add(control_object)
                Else
                    _cbEnabledOnCheckList.Add(control_object)
                    If is_drive_optional_on_asset Then
                        control_object.enabled = False
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Builds the receiving-date row and keeps the picker in _dtpGMTReceiving, replacing any
        ''' earlier reference.
        ''' </summary>
        Private Sub addGMTReceivingToStaticTabs(ByRef tab_page As TabPage, is_updateAble As String, is_required As String, asset_field_name As String _
        , text_label_value As String, text_box_value As String, row_position As Integer, group_id As String, ordering_seq As String _
        , record_name As String, date_control_tag_datarow As DataRow)

            Dim lbl As New Label
            lbl.Text = text_label_value
            lbl.Location = New Point(10, row_position)
            lbl.Size = New Size(165, 16)

            lbl.AutoSize = True

            _dtpGMTReceiving = New clsDateTimePicker
            _dtpGMTReceiving.Size = New Size(165, 16)
            _dtpGMTReceiving.Location = New Point(lbl.Right + 30, row_position)
            _dtpGMTReceiving.Format = DateTimePickerFormat.Custom

            ' Uses the user's first configured date and time patterns unless UseLocal is set; then
            ' it uses the current culture's short date plus long time.
            If _ui.DateTimeFormat.UseLocal = False Then
                _dtpGMTReceiving.CustomFormat = _ui.DateTimeFormat.DatePattern(0) + " " + _ui.DateTimeFormat.TimePattern(0)
            Else
                Dim dtfi As New Globalization.DateTimeFormatInfo()
                _dtpGMTReceiving.CustomFormat = Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern + " " + Globalization.DateTimeFormatInfo.CurrentInfo.LongTimePattern
            End If
            ' An empty stored value maps to DBNull rather than a default date. Otherwise the
            ' stored string is converted for display.
            If text_box_value = "" Then
                _dtpGMTReceiving.Value = System.DBNull.Value
            Else
                _dtpGMTReceiving.Value = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(text_box_value)
            End If

            ' The Clear item lets the user blank the date through onClick_ctxMenuClear.
            Dim menu As New ContextMenu
            Dim miClear As New MenuItem(MultiLang.Translate("Clear"))
            AddHandler miClear.Click, AddressOf onClick_ctxMenuClear
            menu.MenuItems.Clear()
            menu.MenuItems.Add(miClear)
            _dtpGMTReceiving.ContextMenu = menu

            _dtpGMTReceiving.Tag = New NamePlateTag
            _dtpGMTReceiving.Tag.row = date_control_tag_datarow
            _dtpGMTReceiving.Tag.field = record_name

            _dtpGMTReceiving.Tag.required = False

            _dtpGMTReceiving.Tag.updateable = True

            _dtpGMTReceiving.TabStop = True

            ' For a non-pending asset in search mode, a read-only text box shows the value in
            ' place of the picker. No ValueChanged handler is attached, so no edit reaches the
            ' row. The label is added in both branches.
            If GetAssetFieldValue("lc_IsPending") = "0" And (_ui.activeSelection.appMode = AppMode.isSearching) Then

                Dim newDateCtrl As New TextBox
                If _dtpGMTReceiving.BackColor = Color.Salmon Then
                    newDateCtrl.BackColor = _dtpGMTReceiving.BackColor

                End If
                newDateCtrl.Location = _dtpGMTReceiving.Location
                newDateCtrl.Size = _dtpGMTReceiving.Size
                newDateCtrl.Text = _dtpGMTReceiving.Value.ToString
                newDateCtrl.ReadOnly = True
                tab_page.Controls.Add(newDateCtrl)
            Else
                AddHandler _dtpGMTReceiving.ValueChanged, AddressOf DateTimePicker_ValueChanged
                tab_page.Controls.Add(_dtpGMTReceiving)
            End If

            tab_page.Controls.Add(lbl)

        End Sub

        ''' <summary>
        ''' Fills a drop-down list from getManufList. Each item is a spare ComboBox used as a
        ''' holder: its Text, shown through DisplayMember, is the trade name, and its Tag is the
        ''' manufacturer row.
        ''' </summary>
        Private Sub addManuControlsToStaticTabs(ByRef tab_page As TabPage, asset_field_name As String _
        , text_label_value As String, row_position As Integer, group_id As String, ordering_seq As String _
        , record_name As String, combobox_tag_datarow As DataRow)

            Dim manu_combobox_is_populated As Boolean = False
            Dim ds As DataSet = _pdo.getManufList()
            Dim manufRows() As DataRow = ds.Tables("manufacturer").Select()
            Dim ManufRow As DataRow

            Dim row_cnt As Integer = 0

            Dim lbl As New Label
            lbl.Text = text_label_value
            lbl.Location = New Point(10, row_position)
            lbl.Size = New Size(165, 16)

            lbl.AutoSize = True

            Dim manuCB As New ComboBox

            manuCB.Location = New Point(lbl.Right + 30, row_position)

            manuCB.DisplayMember = "Text"
            manuCB.DropDownStyle = ComboBoxStyle.DropDownList

            For Each ManufRow In manufRows

                Dim cboTmp As New ComboBox
                cboTmp.Tag = ManufRow
                cboTmp.Text = CType(ManufRow("manuf_trade_name"), String)

                manuCB.Items.Add(cboTmp)

                ' Both DBNull checks come first so the equality test only sees real values. When
                ' several rows match, the last one wins; a match on the third row sets
                ' SelectedIndex to 2.
                If Not IsDBNull(ManufRow(asset_field_name)) AndAlso Not IsDBNull(combobox_tag_datarow(asset_field_name)) AndAlso ManufRow(asset_field_name) = combobox_tag_datarow(asset_field_name) Then
                    manuCB.SelectedIndex = row_cnt
                    manu_combobox_is_populated = True
                End If
                row_cnt += 1
            Next

            ' With no match the first manufacturer is selected. An empty manufacturer table makes
            ' this assignment throw to the caller, because there is no Try here.
            If manu_combobox_is_populated = False Then
                manuCB.SelectedIndex = 0
            End If

            manuCB.Tag = New NamePlateTag
            manuCB.Tag.row = combobox_tag_datarow
            manuCB.Tag.field = record_name

            manuCB.Tag.updateable = True


            manuCB.Size = New Size(165, 16)


            tab_page.Controls.Add(lbl)
            ' Same read-only substitution as the date field: the text box shares the combo's tag,
            ' and the combo is disabled and never added to the page.
            If (GetAssetFieldValue("lc_IsPending") = "0" And (_ui.activeSelection.appMode = AppMode.isSearching)) Then
                Dim newTextCtrl As New TextBox
                If manuCB.BackColor = Color.Salmon Then
                    newTextCtrl.BackColor = manuCB.BackColor
                End If
                newTextCtrl.Location = manuCB.Location
                newTextCtrl.Size = manuCB.Size
                newTextCtrl.Text = manuCB.Text
                newTextCtrl.Tag = manuCB.Tag
                newTextCtrl.ReadOnly = True
                tab_page.Controls.Add(newTextCtrl)
                manuCB.Enabled = False

            Else
                ' Selection handlers are attached only in the editable branch.
                AddHandler manuCB.SelectedIndexChanged, AddressOf ManuComboBox_SelectedIndexChanged

                AddHandler manuCB.KeyUp, AddressOf ManuComboBox_KeyUp
                tab_page.Controls.Add(manuCB)
            End If
        End Sub

        ''' <summary>
        ''' On key release, copies the tag's field from the selected manufacturer row into the asset
        ''' row. That column must exist in both rows.
        ''' </summary>
        Private Sub ManuComboBox_KeyUp(sender As Object, e As KeyEventArgs)
            Dim removedRow As DataRow = sender.SelectedItem.Tag
            Dim sourceRow As DataRow = sender.tag.row
            Dim fld As String = sender.tag.field
            Dim temp As String
            temp = sourceRow(fld)
            sourceRow(fld) = removedRow(fld)
        End Sub
    End Class

End Namespace
